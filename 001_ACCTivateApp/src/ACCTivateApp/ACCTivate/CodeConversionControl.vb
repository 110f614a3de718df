Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.BandedGrid

Namespace ACCTivateApp.ACCTivate
Public Class CodeConversionControl

    Private m_TemplateID As String
    Private m_Code As String
    Private m_AcctivateIDs As DataTable

    ''' <summary>
    ''' The control starts locked. Editing needs Locked set to False and a SetSource call with a
    ''' non-empty template and code.
    ''' </summary>
    Private m_Locked As Boolean = True

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The template and code are still Nothing here, and Nothing compares equal to "", so the
        ' grid starts read-only.
        UpdateUI()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal Value As Boolean)
            m_Locked = Value
            UpdateUI()
        End Set
    End Property

    Public Sub UpdateUI()

        ' disallow editing when no template or code selected
        Dim AllowEditing As Boolean = (Not m_Locked AndAlso m_TemplateID <> "" AndAlso m_Code <> "")
        ' The new item row is hidden whenever adding is not allowed.
        View.OptionsView.NewItemRowPosition = If(AllowEditing, DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Bottom, DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.None)
        View.OptionsBehavior.AllowAddRows = If(AllowEditing, DefaultBoolean.True, DefaultBoolean.False)
        View.OptionsBehavior.AllowDeleteRows = If(AllowEditing, DefaultBoolean.True, DefaultBoolean.False)
        View.OptionsBehavior.Editable = AllowEditing

    End Sub

    Public Sub SetSource(ByVal TemplateID As String, ByVal Code As String, _
                        ByVal CodeConversions As DataTable, _
                        ByVal AcctivateIDs As DataTable, _
                        ByVal WebIDs As DataTable)
        m_TemplateID = TemplateID
        m_Code = Code
        m_AcctivateIDs = AcctivateIDs
        ' Only rows for the current template and code are shown. InitNewRow fills in the same
        ' TemplateID and Code so that new rows stay inside this filter.
        Grid.DataSource = New DataView(CodeConversions, "TemplateID = '" & Common.PrepLIKEString(TemplateID) & "' AND Code = '" & Common.PrepLIKEString(Code) & "'", "", DataViewRowState.CurrentRows)
        If AcctivateIDs Is Nothing Then
            ' Without a lookup list, the raw column is bound and the editor removed, so the ID is
            ' typed in directly.
            AcctivateIDColumn.FieldName = "AcctivateID"
            AcctivateIDColumn.ColumnEdit = Nothing
            AcctivateIDLookupEdit.DataSource = Nothing
        Else
            AcctivateIDColumn.FieldName = "FullAcctivateID"
            AcctivateIDColumn.ColumnEdit = AcctivateIDLookupEdit
            AcctivateIDLookupEdit.DataSource = AcctivateIDs
        End If
        If WebIDs Is Nothing Then
            WebIDColumn.FieldName = "WebID"
            WebIDColumn.ColumnEdit = Nothing
            WebIDLookupEdit.DataSource = Nothing
        Else
            WebIDColumn.FieldName = "FullWebID"
            WebIDColumn.ColumnEdit = WebIDLookupEdit
            WebIDLookupEdit.DataSource = WebIDs
        End If
        UpdateUI()
    End Sub

    Public Sub SetSource(ByVal User As User, ByVal Template As DataExchange.ShoppingCartTemplate, ByVal Code As String)
        Dim AcctivateIDs As DataTable = Nothing
        Dim WebIDs As DataTable = Nothing
        Dim SQL As String = ""
        ' Only carrier and carrier service have a lookup of their own. Any other code leaves SQL
        ' empty, and the Acctivate ID column becomes a plain text field. The Code is reset to
        ' fixed casing for the filter and the query.
        Select Case Code.ToLower(Globalization.CultureInfo.InvariantCulture)
            Case "carrier"
                SQL = "SELECT NULL As [AcctivateBaseID], [Carrier] AS [AcctivateID], [Description] AS [Description] FROM tbCarrier"
                Code = "Carrier"
            Case "carrierservice"
                SQL = "SELECT cs.[Carrier] AS [AcctivateBaseID], cs.[CarrierService] AS [AcctivateID], c.Carrier + ' ' + cs.[Description] AS [Description] FROM tbCarrierService cs INNER JOIN tbCarrier c ON c.Carrier = cs.Carrier"
                Code = "CarrierService"
        End Select
        Using Session As Session = User.OpenSession(15)
            ' get acctivate codes - display the description of codes that have them
            ' for codes that don't have a description, display the code
            If SQL <> "" Then
                ' The UNION ALL adds an all-NULL row so the drop-down offers an empty choice.
                SQL = "SELECT * FROM (" & SQL & " UNION ALL SELECT NULL As [AcctivateBaseID], NULL AS [AcctivateID], NULL AS [Description]) Q ORDER BY [Description]"
                AcctivateIDs = Session.Connections.ReturnDataTable(SQL, "Codes", False)
                ' The lookup key is the base ID, a tab, then the ID. For example, base "X" and ID
                ' "Y" give "X<tab>Y", a carrier with no base gives "<tab>Y", and the added blank
                ' row gives just a tab. CustomUnboundColumnData must build the cell value the same
                ' way or the lookup finds no match.
                AcctivateIDs.Columns.Add("FullAcctivateID", GetType(String), "ISNULL(AcctivateBaseID, '') + '" & vbTab & "' + ISNULL(AcctivateID, '')")
            End If
            SQL = "SELECT WebBaseID, WebID, Description FROM tbImportCode WHERE Code = " & Common.DBQuote(Code, True) & " AND TemplateID = " & Common.DBQuote(Template.TemplateID, True)
            SQL = "SELECT * FROM (" & SQL & " UNION ALL SELECT NULL AS WebBaseID, NULL AS WebID, NULL AS Description) Q ORDER BY [Description]"
            WebIDs = Session.Connections.ReturnDataTable(SQL, "WebIDs", False)
            WebIDs.Columns.Add("FullWebID", GetType(String), "ISNULL(WebBaseID, '') + '" & vbTab & "' + ISNULL(WebID, '')")
        End Using

        SetSource(Template.TemplateID, Code, Template.CodeConversionTable, AcctivateIDs, WebIDs)
    End Sub

    Public Sub DeleteConversions()
        ' To avoid savechanges sqloption (which rolls back on error anyway), delete the rows
        Dim RowsToDelete As New List(Of DataRow)
        If TypeOf Grid.DataSource Is DataView Then
            ' The rows are collected first because each deleted row leaves the CurrentRows view,
            ' which would change the collection while it is being enumerated.
            For Each Row As DataRowView In CType(Grid.DataSource, DataView)
                RowsToDelete.Add(Row.Row)
            Next Row
            For Each Row As DataRow In RowsToDelete
                Row.Delete()
            Next Row
        End If
    End Sub

    Private Sub View_InitNewRow(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.InitNewRowEventArgs) Handles View.InitNewRow
        Dim Row As DataRowView = CType(View.GetRow(e.RowHandle), DataRowView)
        If Not Row Is Nothing Then
            ' The key, the filter fields and empty IDs are set here so the unbound columns
            ' concatenate strings rather than nulls.
            Row("GUIDImportCodeConversion") = Guid.NewGuid()
            Row("TemplateID") = m_TemplateID
            Row("Code") = m_Code
            Row("AcctivateBaseID") = ""
            Row("AcctivateID") = ""
            Row("WebBaseID") = ""
            Row("WebID") = ""
        End If
    End Sub
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)

        MyBase.OnResize(e)
        ' This keeps the grid filling the whole control.
        Grid.Size = Size

    End Sub

    Private Sub View_CustomUnboundColumnData(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles View.CustomUnboundColumnData

        If e.Column Is AcctivateIDColumn Then
            Dim Row As DataRowView = CType(e.Row, DataRowView)
            If e.IsGetData Then
                If Row Is Nothing Then
                    e.Value = ""
                Else
                    ' This must match the FullAcctivateID expression exactly. The blanks set in
                    ' InitNewRow keep both parts as strings on new rows.
                    e.Value = Row("AcctivateBaseID") & vbTab & Row("AcctivateID")
                End If
            Else
            End If
        ElseIf e.Column Is WebIDColumn Then
            Dim Row As DataRowView = CType(e.Row, DataRowView)
            If e.IsGetData Then
                If Row Is Nothing Then
                    e.Value = ""
                Else
                    e.Value = Row("WebBaseID") & vbTab & Row("WebID")
                End If
            Else
            End If
        End If

    End Sub

    Private Sub View_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles View.CustomColumnDisplayText

        If e.Column Is AcctivateIDColumn Then
            If e.DisplayText = "" Then
                ' When the lookup has no matching row, show only the text after the first tab. For
                ' example, "X<tab>Y" displays as "Y". The limit of 2 keeps any later tabs inside
                ' the ID.
                e.DisplayText = Split(CStr2(e.Value), vbTab, 2).Last
            End If
        ElseIf e.Column Is WebIDColumn Then
            If e.DisplayText = "" Then
                e.DisplayText = Split(CStr2(e.Value), vbTab, 2).Last
            End If
        End If

    End Sub

    Private Sub AcctivateIDLookupEdit_EditValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles AcctivateIDLookupEdit.EditValueChanged
        ' to update unbound columns we have to manually update the bound source field
        ' anyway to update the bound field from an unbound expression requires manually handling the conversion of the custom unbound column to the source column(s)
        Dim Editor As DevExpress.XtraEditors.BaseEdit = CType(Sender, DevExpress.XtraEditors.BaseEdit)
        Dim Row As DataRow = View.GetDataRow(View.FocusedRowHandle)
        ' This splits the lookup key back into its two source columns. A value with no tab gives
        ' one element, so First and Last are the same string and both columns get it.
        Dim Values() As String = Split(CStr(Editor.EditValue), vbTab, 2)
        Row("AcctivateID") = Values.Last
        Row("AcctivateBaseID") = If(Values.Length > 0, CStr(Values.First), "")
    End Sub


    ''' <summary>
    ''' Adds an empty/blank row when the New Item Row is active, has focus and is not in edit mode
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddBlankNewItemRow()

        ' Ensures that an an empty/blank row is added to the grid when the NewItem row is active and in focus
        ' and is not in "edit row" mode.  This "edit row" mode only lasts after a value has been selected from
        ' the displayed drop down list, which results in the "edit row" disappearing with the next "tab" key
        ' and the focus moves to the next row
        If View.IsNewItemRow(View.FocusedRowHandle) AndAlso _
                    Not View.GetRow(View.FocusedRowHandle) Is Nothing Then

            ' Close the editor and add a new empty/blank row
            View.CloseEditor()
            ' Committing the new item row makes the grid show a fresh blank new item row.
            View.UpdateCurrentRow()

        End If

    End Sub

    Public Function ValidateAndUpdate() As Boolean

        ' Any value still in an open editor is posted before the error check, so it is included in
        ' validation.
        View.PostEditor()
        ValidateAndUpdate = Not HasError

    End Function

    Public ReadOnly Property HasError() As Boolean
        Get
            Return OurGrid.ViewHasError(View)
        End Get
    End Property

    Private Sub View_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles View.CellValueChanged
        ' insure that a new row is added to the grid when a value is selected from a drop down list
        AddBlankNewItemRow()
    End Sub

    Private Sub View_KeyUp(sender As Object, e As KeyEventArgs) Handles View.KeyUp

        'exit focus from the grid, detect delete key
        ' the focus may have left for the lookupedit, to delete a row stop editing and suppress the keypress
        ' for now this only works if the selected row is deleted
        If e.KeyCode = Keys.Delete AndAlso View.SelectedRowsCount = 1 AndAlso Not View.GetRow(View.GetSelectedRows()(0)) Is Nothing AndAlso e.Control Then
            e.Handled = True
            DeleteRow()
        End If

    End Sub
    Public Sub DeleteRow()

        ' DeleteRow is public, so it checks the lock itself.
        If View.OptionsBehavior.AllowDeleteRows = DefaultBoolean.False Then Exit Sub
        ' delete the row
        If MsgBox("You have selected 1 row for deletion." & vbCrLf & _
                  "Choose Yes to delete the row or No to exit.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Common.ProductName) _
                    = vbYes Then
            View.CloseEditor()
            ' Pending edits are discarded before the delete so they are not posted to the row
            ' being removed.
            View.CancelUpdateCurrentRow()
            Dim HandleToDelete As Integer = View.GetSelectedRows()(0)
            Dim Row As DataRowView = CType(View.GetRow(HandleToDelete), DataRowView)
            Try
                Row.Delete()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, Common.ProductName)
            End Try

        End If

    End Sub


    Private Sub WebIDLookupEdit_EditValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles WebIDLookupEdit.EditValueChanged
        Dim Editor As DevExpress.XtraEditors.BaseEdit = CType(Sender, DevExpress.XtraEditors.BaseEdit)
        Dim Row As DataRow = View.GetDataRow(View.FocusedRowHandle)
        ' This has the same split rules as the Acctivate ID lookup.
        Dim Values() As String = Split(CStr(Editor.EditValue), vbTab, 2)
        Row("WebID") = Values.Last
        Row("WebBaseID") = If(Values.Length > 0, CStr(Values.First), "")

    End Sub

    Private Sub AcctivateIDLookupEdit_CustomDisplayText(sender As System.Object, e As DevExpress.XtraEditors.Controls.CustomDisplayTextEventArgs) Handles AcctivateIDLookupEdit.CustomDisplayText
        'show web ids without description as the web id, i.e. leave the baseid off but show it with description
        If e.DisplayText = "" Then
            e.DisplayText = Split(CStr2(e.Value), vbTab, 2).Last
        End If

    End Sub

    Private Sub WebIDLookupEdit_CustomDisplayText(sender As Object, e As DevExpress.XtraEditors.Controls.CustomDisplayTextEventArgs) Handles WebIDLookupEdit.CustomDisplayText
        'show web ids without description as the web id, i.e. leave the baseid off but show it with description
        If e.DisplayText = "" Then
            e.DisplayText = Split(CStr2(e.Value), vbTab, 2).Last
        End If
    End Sub

End Class
End Namespace
