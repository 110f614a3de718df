' Handles the order-detail grid's row operations and in-cell editors for a sales order: inserting,
' moving and deleting detail rows, focusing a given detail, and filling and sizing the lookup
' dropdowns each time an editor opens. Insert and move first call ValidateAndUpdate, which posts
' the active editor and validates the row. Deletions and lookup closes end in Recompute so that
' totals follow the edit. Editor buttons raise events such as BrowseForProduct, BrowseForPriceCode
' and ShowSpecialInstructions so the host supplies the dialogs, and the results are written back
' into the focused SalesOrderDetail. m_CurrentSalesOrderDetail is shared state: InsertRow sets it,
' ValidateAndUpdate reads it, and its PropertyChanged events are forwarded only while it is still
' the focused row.
Imports ACCTivateApp.Common
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.AppConfigDataSet
Imports DevExpress.XtraEditors
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils
Imports DevExpress.Skins

Namespace ACCTivateApp.ACCTivate
Partial Public Class OrderDetailGridControl
    Inherits UserControlAcct

    ''' <summary>
    ''' Shows the detail tooltip on demand rather than on hover, so the user can read why a cell
    ''' cannot be edited. It does nothing when no in-cell editor is open.
    ''' </summary>
    Public Sub ForceDisplayDetailViewTooltip()
        Dim ForcedEditor As BaseEdit = View.ActiveEditor
        If ForcedEditor IsNot Nothing Then
            Dim CursorPosition As Point = ForcedEditor.PointToClient(Cursor.Position) 'used for test
            ' The hint is anchored at the editor's bottom-left corner, converted to screen
            ' coordinates, so it appears just below the cell.
            Dim ToolTipLocation As Point = ForcedEditor.PointToScreen(New Point(0, ForcedEditor.Size.Height))
            Dim EventArgs As New DevExpress.Utils.ToolTipControllerGetActiveObjectInfoEventArgs(ForcedEditor, Nothing, New ToolTipControlInfo(), ToolTipLocation)
            ' Calls the controller's GetActiveObjectInfo handler directly with synthetic args, so
            ' it fills Info the same way it would for a real hover.
            DetailToolTipController_GetActiveObjectInfo(View, EventArgs)
            ' The hint is shown only if the handler produced non-empty text.
            If EventArgs.Info IsNot Nothing AndAlso EventArgs.Info.Text <> "" Then
                DetailToolTipController.ShowHint(EventArgs.Info.Text, ToolTipLocation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no focused detail (for example, the new-item row), this just starts a new row.
    ''' Otherwise it validates the current row first and stops if validation fails, so an invalid
    ''' row is never left behind.
    ''' </summary>
    Public Sub InsertRow()
        Dim detail As SalesOrderDetail = FocusedDetail, currentLineNumber As Integer
        If detail Is Nothing Then
            View.AddNewRow()
            AddBlankNewItemRow() 'This shouldn't be necessary
        Else
            If Not ValidateAndUpdate(True) Then
                Exit Sub
            End If
            'We are inserting before the currently focused row, so the current detail will become the
            'next detail.
            currentLineNumber = DefaultIfNull(detail.LineNumber, -1) 'This row was focused, so it is safe to cast it. 
            'Add a new row and it will be in edit mode
            View.AddNewRow()
            AddBlankNewItemRow()
            'Some time later, the Enter edit mode event will fire.  If I remember the current detail here it will be used 
            'to reset the current detail and everything will continue to work off the detail.
            'When the BeginNewRow event occurs a blank row will be inserted, bumping my detail down, so I have to 
            'remember it now (or actually its line number).
            m_CurrentSalesOrderDetail = SalesOrderDetail 'Note the new row is set as the current detail
            For Each detail In m_SalesOrder.SalesOrderDetails
                'All details with a line number >= the one inserted need to be updated
                Dim LineNumber As Integer = DefaultIfNull(detail.LineNumber, -1)
                If LineNumber >= currentLineNumber Then
                    detail.LineNumber = LineNumber + 1
                End If
            Next
            'When the row was added, a new blank row was added with a line number of currentLineNumber.  
            'When m_CurrentSalesOrderDetail is set to the blank last row and it fires the property changed event, 
            'it as has a line number == currentLineNumber, it will be recognized and the new detail will be updated to have 
            'that line number.  Within the event handler, the new detail will be given the line number in which it was 
            'inserted.
            SalesOrderDetail.LineNumber = currentLineNumber
            ' Refreshing re-sorts the grid by the renumbered lines, and focusing ProductIDColumn
            ' puts the user on the first field to fill.
            RefreshData()
            View.FocusedColumn = ProductIDColumn
        End If
    End Sub

    ''' <summary>
    ''' True only when focus is on the grid's new-item row and that row has no detail object behind
    ''' it yet. A new-item row that already holds a detail counts as a real row.
    ''' </summary>
    Public ReadOnly Property IsAddRow As Boolean
        Get
            Dim Result As Boolean = True
            If View.IsNewItemRow(View.FocusedRowHandle) Then
                If Not View.GetRow(View.FocusedRowHandle) Is Nothing Then
                    Result = False
                End If
            Else
                Result = False
            End If
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the focused row's object, or Nothing. The setter focuses the row holding
    ''' the given detail, or the new-item row when given Nothing.
    ''' </summary>
    Public Property SalesOrderDetail As ACCTivate.Documents.SalesOrderDetail
        Get
            Return DirectCast(View.GetFocusedRow, ACCTivate.Documents.SalesOrderDetail)
        End Get
        Set(value As ACCTivate.Documents.SalesOrderDetail)
            Dim Row As Integer
            If value Is Nothing Then
                Row = DevExpress.XtraGrid.GridControl.NewItemRowHandle
            Else
                ' FindRow reports Integer.MinValue when the object is not in the data rows. A
                ' detail that is still pending in the new-item row is then matched by identity.
                Row = View.FindRow(value)
                If Row = Integer.MinValue Then
                    If value Is View.GetRow(DevExpress.XtraGrid.GridControl.NewItemRowHandle) Then
                        Row = DevExpress.XtraGrid.GridControl.NewItemRowHandle
                    End If
                End If
            End If
            View.FocusedRowHandle = Row
            ' Assigning FocusedRowHandle can be refused by the view (for example, by an invalid
            ' handle or row validation). The row is scrolled into view only when focus really
            ' moved.
            If View.FocusedRowHandle = Row Then
                View.MakeRowVisible(Row)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Deletes only the first selected row after a Yes/No confirmation whose default button is No.
    ''' The detail's own CanDelete message, if non-empty, blocks the delete.
    ''' </summary>
    Public Sub DeleteRow()
        If View.OptionsBehavior.AllowDeleteRows = DefaultBoolean.False Then Exit Sub
        Dim SelectedRowHandles() As Integer
        'Force the current row update
        View.CloseEditor()
        'This handles the issue where new row is edited using delete key.
        View.CancelUpdateCurrentRow()
        ' After CancelUpdateCurrentRow, the first selected handle is taken as the row to delete.
        SelectedRowHandles = View.GetSelectedRows()
        Dim detail As ACCTivate.Documents.SalesOrderDetail
        detail = DirectCast(View.GetRow(SelectedRowHandles(0)), ACCTivate.Documents.SalesOrderDetail)
        Dim ErrMsg As String
        ErrMsg = detail.CanDelete()
        If ErrMsg <> "" Then
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Common.ProductName)
        Else
            If MsgBox("You have selected 1 row for deletion." & vbCrLf &
                           "Choose Yes to delete the row or No to exit.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Common.ProductName) = MsgBoxResult.Yes Then
                ' A failed Delete is logged and shown, but the focus reset and Recompute below
                ' still run.
                Try
                    detail.Delete()
                Catch ex As Exception
                    ErrorLog.MsgLog(ex.Message, ex, "")
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, Common.ProductName)
                End Try
                'Setting the current detail to nothing forces the property edits to be disabled.
                View_FocusedRowChanged(Nothing, Nothing)
                ' Totals are recomputed after a delete so they no longer include the removed line.
                Recompute(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+Delete deletes, and only when exactly one row with a detail object is selected. A plain
    ''' Delete is left to the view.
    ''' </summary>
    Private Sub View_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles View.KeyUp
        If e.KeyCode = Keys.Delete Then
            If View.SelectedRowsCount = 1 AndAlso View.GetRow(View.GetSelectedRows(0)) IsNot Nothing Then
                If e.Control Then
                    e.Handled = True
                    DeleteRow() 'single select for now.
                End If
            End If
        End If
    End Sub


    Private Sub View_MouseUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles View.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' All four menu items share the same base conditions (control not read-only, a real
            ' detail focused, order not complete). Move up and move down additionally depend on
            ' the row's position.
            InsertRowMenuItem.Enabled = Not m_ReadOnly AndAlso Not IsAddRow AndAlso SalesOrderDetail IsNot Nothing AndAlso
                                        m_SalesOrder.OrderStatus <> "C" 'Complete is the only readonly state
            MoveRowUpMenuItem.Enabled = Not m_ReadOnly AndAlso Not IsAddRow AndAlso SalesOrderDetail IsNot Nothing AndAlso
                                        Not IsFirstDetail AndAlso m_SalesOrder.OrderStatus <> "C" 'Complete is the only readonly state
            MoveRowDownMenuItem.Enabled = Not m_ReadOnly AndAlso Not IsAddRow AndAlso SalesOrderDetail IsNot Nothing AndAlso
                                        Not IsLastDetail AndAlso m_SalesOrder.OrderStatus <> "C" 'Complete is the only readonly state
            DeleteRowMenuItem.Enabled = Not m_ReadOnly AndAlso Not IsAddRow AndAlso SalesOrderDetail IsNot Nothing AndAlso
                                        m_SalesOrder.OrderStatus <> "C" 'Complete is the only readonly state
            ' The popup opens at the mouse position, translated from grid coordinates to screen
            ' coordinates.
            ContextPopupMenu.Show(Grid.PointToScreen(e.Location))
        End If
    End Sub

    ''' <summary>
    ''' Compares row handles, not line numbers: handle 0 is the top data row in the view's current
    ''' order.
    ''' </summary>
    Public ReadOnly Property IsFirstDetail As Boolean
        Get
            Return View.FocusedRowHandle = 0
        End Get
    End Property

    Public ReadOnly Property IsLastDetail As Boolean
        Get
            ' With a single data row, DataRowCount - 1 is 0, so IsFirstDetail and IsLastDetail are
            ' both true and neither move is offered.
            Return View.FocusedRowHandle = View.DataRowCount - 1
        End Get
    End Property

    Private Sub View_RowCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles View.RowCellStyle
        ' A non-zero backordered quantity is drawn in red. This runs only when focused-row
        ' highlighting is off, and only for Decimal cell values.
        If e.Column Is QtyBackorderedColumn AndAlso Not View.OptionsSelection.EnableAppearanceFocusedRow Then
            If TypeOf e.CellValue Is Decimal AndAlso CDec(e.CellValue) <> 0 Then
                e.Appearance.ForeColor = Color.Red
            End If
        End If
    End Sub

    Protected ReadOnly Property Skin As Skin
        Get
            ' Resolves the common skin that matches the grid's current look-and-feel settings.
            Return CommonSkins.GetSkin(Grid.LookAndFeel)
        End Get
    End Property

    ''' <summary>
    ''' Runs each time an in-cell editor opens and rebinds the dropdown for the focused column,
    ''' because several lists depend on the focused detail. Columns not listed here keep their
    ''' editor unchanged.
    ''' </summary>
    Private Sub View_ShownEditor(ByVal sender As Object, ByVal e As EventArgs) Handles View.ShownEditor
        Dim SenderView As DevExpress.XtraGrid.Views.Base.ColumnView = DirectCast(sender, DevExpress.XtraGrid.Views.Base.ColumnView)
        Dim detail As ACCTivate.Documents.SalesOrderDetail = FocusedDetail
        'Populate the lookup lists if they haven't been populated or the are data query sensitive.
        If SenderView.FocusedColumn Is LineTypeColumn AndAlso
                TypeOf (SenderView.ActiveEditor) Is DevExpress.XtraEditors.LookUpEdit Then
            Dim LineTypeEdit As DevExpress.XtraEditors.LookUpEdit = DirectCast(SenderView.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
            Dim tblLineType As DataTable = DirectCast(LineTypeLookup.DataSource, DataTable)
            ' The line-type filter is dropped only when the CashAndCarry license option is
            ' authorized. Otherwise some line types are hidden from the list.
            Dim filter As String = If(m_User.Application.IsAuthorized(LicenseOption.CashAndCarry), "", "NOT ID IN ('D', 'S')")
            Dim LineTypeView As New DataView(tblLineType, filter, "", DataViewRowState.CurrentRows)
            LookUpEdit_Init(LineTypeEdit, LineTypeView, LineTypeView.Count)
        ElseIf SenderView.FocusedColumn Is UnitColumn AndAlso
                TypeOf (SenderView.ActiveEditor) Is DevExpress.XtraEditors.LookUpEdit Then
            Dim UnitEdit As DevExpress.XtraEditors.LookUpEdit = DirectCast(SenderView.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
            ' The handler is removed before it is added so that reopening the editor never
            ' subscribes BeforePopup more than once.
            RemoveHandler DirectCast(UnitEdit.Properties, DevExpress.XtraEditors.Repository.RepositoryItemPopupBase).BeforePopup, AddressOf BeforePopup
            AddHandler DirectCast(UnitEdit.Properties, DevExpress.XtraEditors.Repository.RepositoryItemPopupBase).BeforePopup, AddressOf BeforePopup
            ' UnitData is refreshed for the focused detail (or Nothing) before its View is read.
            ' When the refresh leaves View as Nothing, the editor keeps its previous list.
            m_DropdownData.UnitData.Refresh(detail)
            'This is the only one like this.  All other columns are data filtered by a columns to the left, not
            'other columns in its own table
            If detail Is Nothing OrElse detail.LineType = "N" Then
                ' A missing detail or line type "N" uses the fixed m_NonStandardUnit table instead
                ' of the product's unit list.
                LookUpEdit_Init(UnitEdit, m_NonStandardUnit, m_NonStandardUnit.Rows.Count())
            Else
                If m_DropdownData.UnitData.View IsNot Nothing Then
                    LookUpEdit_Init(UnitEdit, m_DropdownData.UnitData.View, m_DropdownData.UnitData.View.Count)
                End If
            End If
        ElseIf SenderView.FocusedColumn Is PriceUnitColumn AndAlso
                TypeOf (SenderView.ActiveEditor) Is DevExpress.XtraEditors.LookUpEdit Then
            Dim PriceUnitEdit As DevExpress.XtraEditors.LookUpEdit = DirectCast(SenderView.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
            ' Price units follow the same rule as units: line type "N" or no detail uses
            ' m_NonStandardUnit, and otherwise the refreshed PriceUnitData view is used.
            m_DropdownData.PriceUnitData.Refresh(detail)
            If detail Is Nothing OrElse detail.LineType = "N" Then
                LookUpEdit_Init(PriceUnitEdit, m_NonStandardUnit, m_NonStandardUnit.Rows.Count())
            Else
                If m_DropdownData.PriceUnitData.View IsNot Nothing Then
                    LookUpEdit_Init(PriceUnitEdit, m_DropdownData.PriceUnitData.View, m_DropdownData.PriceUnitData.View.Count)
                End If
            End If
        ElseIf SenderView.FocusedColumn Is LocationColumn AndAlso
                TypeOf (SenderView.ActiveEditor) Is DevExpress.XtraEditors.GridLookUpEdit Then
            Dim LocationEdit As GridLookUpEdit = DirectCast(SenderView.ActiveEditor, GridLookUpEdit)
            'Force resizing when called
            RemoveHandler DirectCast(DirectCast(LocationEdit.Properties, RepositoryItemGridLookUpEditBase).View, GridView).RowCountChanged, AddressOf OnRowCountChanged
            AddHandler DirectCast(DirectCast(LocationEdit.Properties, RepositoryItemGridLookUpEditBase).View, GridView).RowCountChanged, AddressOf OnRowCountChanged
            m_DropdownData.LocationData.Refresh(detail)
            If m_DropdownData.LocationData.View IsNot Nothing Then
                LookUpEdit_Init(LocationEdit, m_DropdownData.LocationData.View, m_DropdownData.LocationData.View.Count)
            End If
        ElseIf SenderView.FocusedColumn Is WarehouseColumn AndAlso
                TypeOf (SenderView.ActiveEditor) Is DevExpress.XtraEditors.GridLookUpEdit Then
            Dim WarehouseEdit As GridLookUpEdit = DirectCast(SenderView.ActiveEditor, GridLookUpEdit)
            'Force resizing when called
            RemoveHandler DirectCast(DirectCast(WarehouseEdit.Properties, RepositoryItemGridLookUpEditBase).View, GridView).RowCountChanged, AddressOf OnRowCountChanged
            AddHandler DirectCast(DirectCast(WarehouseEdit.Properties, RepositoryItemGridLookUpEditBase).View, GridView).RowCountChanged, AddressOf OnRowCountChanged
            ' Warehouses are refreshed per detail, so the list matches the focused line's product.
            m_DropdownData.ProductWarehouseData.Refresh(detail)
            If m_DropdownData.ProductWarehouseData.View IsNot Nothing Then
                LookUpEdit_Init(WarehouseEdit, m_DropdownData.ProductWarehouseData.View, m_DropdownData.ProductWarehouseData.View.Count)
            End If
        ElseIf SenderView.FocusedColumn Is TaxCodeColumn AndAlso
                TypeOf (SenderView.ActiveEditor) Is DevExpress.XtraEditors.LookUpEdit Then
            Dim TaxCodeEdit As LookUpEdit = DirectCast(SenderView.ActiveEditor, LookUpEdit)
            Dim tblTaxCode As DataView = DirectCast(DirectCast(TaxCodeColumn.ColumnEdit, RepositoryItemLookUpEdit).DataSource, DataView)
            ' For a not-for-resale product, only tax codes with Taxable=0 are offered. A new
            ' DataView over the same underlying table is used so that the column's shared view
            ' keeps its own filter.
            If detail IsNot Nothing AndAlso detail.ProductValues.NotForResale Then
                'Must provide an empty tax code for this product.
                Dim TaxCodeView As New DataView(tblTaxCode.Table, "Taxable=0", "", DataViewRowState.CurrentRows)
                LookUpEdit_Init(TaxCodeEdit, TaxCodeView, TaxCodeView.Count)
            Else
                LookUpEdit_Init(TaxCodeEdit, tblTaxCode, tblTaxCode.Count)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is used to handle real time resizing the part that is most commonly resized.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BeforePopup(ByVal sender As Object, e As EventArgs)
        ' Resizes the popup just before it opens, using the editor's current DropDownRows as the
        ' row count.
        Dim edit As DevExpress.XtraEditors.LookUpEdit = TryCast(Me.View.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
        UpdateDropDownSize(edit, edit.Properties.DropDownRows)
    End Sub

    Private Sub OnRowCountChanged(ByVal sender As Object, e As EventArgs)
        ' Resizes the grid-lookup popup to the number of rows its inner view currently shows, so
        ' the popup shrinks or grows as filtering changes that count.
        Dim edit As DevExpress.XtraEditors.GridLookUpEdit = TryCast(Me.View.ActiveEditor, DevExpress.XtraEditors.GridLookUpEdit)
        Dim PopupView As GridView = edit.Properties.View
        UpdateDropDownSize(edit, PopupView.DataRowCount)
    End Sub

    ''' <summary>
    ''' Height is header plus footer plus 19 pixels per row, capped at 10 rows. Example: 25 rows
    ''' with a header and no footer gives 23 + 19 × 10 = 213, and 0 rows gives 23.
    ''' </summary>
    Private Function ComputeViewHeight(ByVal RowCount As Integer, ByVal HasHeader As Boolean, ByVal HasFooter As Boolean) As Integer
        Const DefaultRowHeight As Integer = 19
        Const MaxDropDownRowCount As Integer = 10
        Const HeaderHeight As Integer = 23
        Const FooterHeight As Integer = 23
        Dim Result As Integer
        Result = If(HasHeader, HeaderHeight, 0) + If(HasFooter, FooterHeight, 0) + DefaultRowHeight * Math.Min(RowCount, MaxDropDownRowCount)
        Return Result
    End Function

    ''' <summary>
    ''' Repository-item version: it always reserves a header, keeps the current width, and sets the
    ''' minimum size equal to the new size so the popup cannot shrink below its rows.
    ''' </summary>
    Private Sub UpdateDropDownSize(ByVal Edit As DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEdit, ByVal RowCount As Integer)
        Edit.PopupFormSize = New Size(Edit.PopupFormSize.Width, ComputeViewHeight(RowCount, True, False))
        Edit.PopupFormMinSize = Edit.PopupFormSize
    End Sub

    Private Sub UpdateDropDownSize(ByVal Edit As DevExpress.XtraEditors.LookUpEditBase, ByVal RowCount As Integer)
        Dim IsGridLookUp As Boolean, s As Size
        'The GridLookupEdit is the only time a GridView is used.
        IsGridLookUp = Edit.EditorTypeName.IsEqual("OurGridLookUpEdit", True)
        s = New Size(Edit.Properties.PopupFormSize.Width, ComputeViewHeight(RowCount, IsGridLookUp, False))
        Edit.Properties.PopupFormSize = s
        ' The minimum size equals the computed size, which keeps the popup from being shrunk below
        ' its row height.
        Edit.Properties.PopupFormMinSize = s
        Dim LookUpEditor As DevExpress.XtraEditors.LookUpEdit = TryCast(Edit, DevExpress.XtraEditors.LookUpEdit)
        If LookUpEditor IsNot Nothing Then
            'This needs to be the number of rows because you will never have more rows than you show.
            LookUpEditor.Properties.DropDownRows = RowCount
        End If
        'Can't work unless I call this again, but I don't know which one failed.
        Edit.Refresh()
    End Sub

    ''' <summary>
    ''' Binds a data source and row count to whichever lookup type Edit is. A Nothing DataSource
    ''' keeps the editor's current source and only resizes it. An editor of any other type is left
    ''' unchanged.
    ''' </summary>
    Private Sub LookUpEdit_Init(ByVal Edit As Object, ByVal DataSource As Object, ByVal RowCount As Integer)
        Try
            If TypeOf Edit Is DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit Then
                Dim edit2 As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit = DirectCast(Edit, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit)
                If DataSource IsNot Nothing Then
                    edit2.DataSource = DataSource
                End If
                ' The plain repository item only gets DropDownRows; its popup height is not
                ' recomputed here.
                edit2.DropDownRows = RowCount
            ElseIf TypeOf Edit Is DevExpress.XtraEditors.GridLookUpEdit Then
                Dim edit2 As GridLookUpEdit = DirectCast(Edit, GridLookUpEdit)
                If DataSource IsNot Nothing Then
                    edit2.Properties.DataSource = DataSource
                End If
                UpdateDropDownSize(edit2, RowCount)
            ElseIf TypeOf Edit Is RepositoryItemGridLookUpEdit Then
                Dim edit2 As RepositoryItemGridLookUpEdit = DirectCast(Edit, RepositoryItemGridLookUpEdit)
                If DataSource IsNot Nothing Then
                    edit2.DataSource = DataSource
                End If
                UpdateDropDownSize(edit2, RowCount)
            ElseIf TypeOf Edit Is OurLookUpEdit Then
                Dim edit2 As OurLookUpEdit = DirectCast(Edit, OurLookUpEdit)
                If DataSource IsNot Nothing Then
                    edit2.Properties.DataSource = DataSource
                End If
                UpdateDropDownSize(edit2, RowCount)
            End If
        Catch ex As Exception 'Avoid a crash.
            ErrorLog.MsgLog(ex.Message, ex, "")
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Common.ProductName)
        End Try
    End Sub

    Friend ReadOnly Property LocationTable As DataTable
        Get
            Dim Result As DataTable
            ' The location column's repository editor holds the location list, so its DataSource
            ' is cast to DataTable.
            Result = CType(CType(LocationColumn.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEdit).DataSource, DataTable)
            Return Result
        End Get
    End Property

    Private Sub PriceNumberEdit_Validating(Sender As Object, e As System.ComponentModel.CancelEventArgs) Handles NumberEdit.Validating, PriceEdit.Validating
        ' Handles both the number and the price editors. Only the editor currently active in the
        ' grid is evaluated, and blank text is left as is.
        If Sender Is Nothing OrElse Not Sender Is View.ActiveEditor Then
            Exit Sub
        End If
        If Trim(CStr2(View.ActiveEditor.EditValue)) = "" Then Exit Sub
        'Code copied LineItemPrice_Validating().  Affecting both columns
        Dim err As String = ""
        ' The text is passed to Expression.Evaluate. When err comes back empty, the editor value
        ' is replaced with the Decimal result.
        Dim Result As Decimal = Expression.Evaluate(CStr2(View.ActiveEditor.EditValue), Nothing, err)
        ' On an expression error, the message is shown and ExpressionError is raised. e.Cancel is
        ' not set, so focus can still leave the cell with the unevaluated text.
        If err <> "" Then
            MsgBox(err, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Common.ProductName)
            RaiseEvent ExpressionError(err)
        Else
            View.ActiveEditor.EditValue = Result
        End If
    End Sub

    Private Sub View_ValidateRow(sender As Object, e As DevExpress.XtraGrid.Views.Base.ValidateRowEventArgs) Handles View.ValidateRow
        ' Every row validation recomputes the order, so totals reflect each committed row.
        Recompute(True)
    End Sub

    'Handles all lookup lists with less than 15(?) values in them because they are loaded on startup and not query sensitive.
    Private Sub RepositoryItemLookUpEdit_Closed(sender As System.Object, e As DevExpress.XtraEditors.Controls.ClosedEventArgs) Handles LineTypeLookup.Closed, DisplayUnitLookup.Closed, PriceUnitLookup.Closed, TaxCodeLookup.Closed, WarehouseLookup.Closed, LocationLookup.Closed
        ' When the close happens during a WinForms focus change (FocusInternal on the call stack),
        ' nothing is posted or recomputed and the grid is not refocused.
        If Environment.StackTrace.Contains("System.Windows.Forms.Control.FocusInternal") Then
            Exit Sub
        End If
        View.PostEditor()
        If Not HasError Then
            Recompute(True)
            SetColumnLocks()
        End If
        ' Focus returns to the grid after the dropdown closes so that keyboard navigation
        ' continues in the cells.
        Grid.Focus()
    End Sub

    Public ReadOnly Property FocusedDetail As SalesOrderDetail
        Get
            ' Same as the SalesOrderDetail getter but read through the focused row handle. It
            ' yields Nothing on the new-item row before it has a detail.
            Return DirectCast(View.GetRow(View.FocusedRowHandle), SalesOrderDetail)
        End Get
    End Property
    ''' <summary>
    ''' Validation runs first so a pending edit is committed before the detail's position changes.
    ''' RefreshData then redraws the grid in the new order.
    ''' </summary>
    Public Sub MoveUp()
        Dim detail As SalesOrderDetail = FocusedDetail
        If detail Is Nothing Then Exit Sub
        If Not ValidateAndUpdate() Then Exit Sub
        detail.Move(True)
        RefreshData()
    End Sub

    Public Sub MoveDown()
        Dim detail As SalesOrderDetail = FocusedDetail
        If detail Is Nothing Then Exit Sub
        If Not ValidateAndUpdate() Then Exit Sub
        ' Move(False) moves the detail down. The focused row is not explicitly changed here.
        detail.Move(False)
        RefreshData()
    End Sub

    Public Sub RefreshData()
        View.RefreshData()
    End Sub

    Protected Sub RefreshRow()
        ' RefreshRow is skipped when the focused handle is not a valid row, such as when nothing
        ' is focused.
        If View.IsValidRowHandle(View.FocusedRowHandle) Then
            View.RefreshRow(View.FocusedRowHandle)
        End If
    End Sub

    Public ReadOnly Property HasError As Boolean
        Get
            ' Error state is read from the view through OurGrid.ViewHasError, so it reflects the
            ' row and cell errors currently set on the grid.
            Return OurGrid.ViewHasError(View)
        End Get
    End Property

    ''' <summary>
    ''' Returns true if the current row is successfully validated and updated.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidateAndUpdate(Optional CheckForBlankProductID As Boolean = True) As Boolean
        ' The product ID is captured before the editor is posted, so that a change made through
        ' the editor during this call can be detected afterwards.
        Dim ProductID As String = ""
        ' The tracked current detail takes priority. The focused row is used only when no current
        ' detail is set.
        If m_CurrentSalesOrderDetail IsNot Nothing Then
            ProductID = m_CurrentSalesOrderDetail.ProductID
        ElseIf SalesOrderDetail IsNot Nothing Then 'Use View.Focused row to force a change
            ProductID = SalesOrderDetail.ProductID
        End If
        View.PostEditor()
        ValidateRow(CheckForBlankProductID)
        'A hack.  If the Product ID changed during the use of the edit control, treat it as an edit control losing focus
        'since the post doesn't represent a commit by the edit control.
        'Force an update to resave the file
        If Not HasError Then
            ' Example: the current detail starts as product A and the posted editor changes it to
            ' B. The comparison differs, so ProductID change handling runs even though the editor
            ' never lost focus.
            If m_CurrentSalesOrderDetail IsNot Nothing AndAlso ProductID.IsNotEqual(m_CurrentSalesOrderDetail.ProductID, True) Then
                RaiseEvent CurrentDetailPropertyChanged(m_CurrentSalesOrderDetail, "ProductID")
            End If
            SetColumnLocks()
        End If
        ' Callers such as InsertRow, MoveUp and MoveDown abort when this returns False.
        Return Not HasError
    End Function

    Public Sub CloseEditor()
        View.CloseEditor()
    End Sub

    Public Sub SendToExcel()
        Excel.OpenExcel(View, "", Nothing)
    End Sub

    Private Sub m_SalesOrder_LookupProductID(Sender As Object, ByRef ProductID As String, ByRef GUIDProduct As Guid?, ByRef RecordCount As Integer, ByRef Handled As Boolean) Handles m_SalesOrder.LookupProductID
        ' Forwards the sales order's product lookup request to the host unchanged. The ByRef
        ' values the host sets flow back to the order.
        RaiseEvent LookupProductID(Sender, ProductID, GUIDProduct, RecordCount, Handled)
    End Sub

    Private Sub ProductButtonEdit_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProductButtonEdit.ButtonClick
        Dim ProductID As String = ""
        Dim GUIDProduct As Guid?
        Dim GUIDWarehouse As Guid?
        Dim WasCancelled As Boolean
        Dim Detail As SalesOrderDetail = FocusedDetail
        ' When the product column is read-only, the button shows the detail tooltip instead of
        ' browsing.
        If ProductIDColumn.ReadOnly Then
            ForceDisplayDetailViewTooltip()
            Exit Sub
        End If
        RaiseEvent BrowseForProduct(Detail, ProductID, GUIDProduct, GUIDWarehouse, WasCancelled)
        ' The product is applied only when the host sets WasCancelled and returns both a product
        ' ID and a product GUID. Otherwise the row is left alone.
        If WasCancelled AndAlso ProductID <> "" AndAlso GUIDProduct IsNot Nothing Then
            'Make a new pending row
            If IsAddRow Then
                InsertRow()
            End If
            ' The detail is re-read after a possible InsertRow, because the focused row may now be
            ' the newly inserted one.
            Detail = SalesOrderDetail
            Try
                Detail.SetProduct(GUIDProduct.Value, ProductID) 'This can bump the qtyordered, unit, and price!
                ' The host's warehouse is applied only when one was returned and the product
                ' requires it. A non-empty message from SetGUIDWarehouse is shown, and the product
                ' stays set.
                If GUIDWarehouse IsNot Nothing AndAlso Detail.IsWarehouseRequired Then
                    Dim err As String = Detail.SetGUIDWarehouse(ToStringGuid(GUIDWarehouse))
                    If err <> "" Then
                        MsgBox(err, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Common.ProductName)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.MsgLog(ex.Message, ex, "")
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, Common.ProductName)
            End Try
            ' Validation, column locks, recompute and refresh run even if setting the product
            ' threw, so the grid reflects whatever state the detail reached.
            ValidateRow(True)
            SetColumnLocks()
            Recompute(True)
            RefreshRow()
            ' Focus moves to the quantity column next, unless that column is read-only.
            If Not QtyOrderedColumn.OptionsColumn.ReadOnly Then
                View.FocusedColumn = QtyOrderedColumn
            End If
        End If
    End Sub

    Private Sub PriceCodeLookup_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles PriceCodeButtonEdit.ButtonClick
        Dim PriceCode As String = ""
        Dim WasCancelled As Boolean
        ' The price-code browse is ignored when the column is read-only or no detail is focused.
        If PriceCodeColumn.ReadOnly Then
            Exit Sub
        End If
        Dim detail As SalesOrderDetail = FocusedDetail
        If detail Is Nothing Then
            Exit Sub
        End If
        RaiseEvent BrowseForPriceCode(detail, PriceCode, WasCancelled)
        ' The code is written only when the host sets WasCancelled and returns a non-empty price
        ' code. Column locks are then reapplied, since the price code can affect which cells are
        ' editable.
        If WasCancelled AndAlso PriceCode <> "" Then
            detail.PriceCode = PriceCode
            SetColumnLocks()
        End If
    End Sub

    Private Sub InstructionsButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles InstructionsButtonEdit.ButtonClick
        Dim details As SalesOrderDetail
        Dim WasCancelled As Boolean
        details = (FocusedDetail)
        If details Is Nothing Then
            Exit Sub
        End If
        ' The current instructions are passed to the host, and the possibly edited text is written
        ' back only when WasCancelled comes back True.
        Dim Instructions As String = details.SpecialInstructions
        RaiseEvent ShowSpecialInstructions(details, Instructions, WasCancelled)
        If WasCancelled Then
            details.SpecialInstructions = Instructions
        End If
    End Sub

    ''' <summary>
    ''' The context-menu items route to the same public methods the host can call, so both paths get
    ''' the same validation.
    ''' </summary>
    Private Sub InsertRowMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles InsertRowMenuItem.Click
        InsertRow()
    End Sub

    Private Sub MoveRowUpMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MoveRowUpMenuItem.Click
        MoveUp()
    End Sub

    Private Sub MoveRowDownMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MoveRowDownMenuItem.Click
        MoveDown()
    End Sub

    Private Sub DeleteRowMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteRowMenuItem.Click
        DeleteRow()
    End Sub

    Private Sub SendToExcelMenuItem_Click(sender As Object, e As EventArgs) Handles SendToExcelMenuItem.Click
        SendToExcel()
    End Sub

    Private Sub RestoreSettingsMenuItem_Click(sender As Object, e As System.EventArgs) Handles RestoreSettingsMenuItem.Click
        ' Restores the saved grid layout and then tells the host, passing this control, that the
        ' layout changed.
        RestoreLayout()
        RaiseEvent LayoutChangedByUser(Me)
    End Sub

    Private Sub m_CurrentSalesOrderDetail_PropertyChanged(sender As System.Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles m_CurrentSalesOrderDetail.PropertyChanged
        'Happens as the row transitions
        'This is called on the old detail when focus changes to a new detail
        If sender Is m_CurrentSalesOrderDetail AndAlso m_CurrentSalesOrderDetail Is SalesOrderDetail Then
            RaiseEvent CurrentDetailPropertyChanged(m_CurrentSalesOrderDetail, e.PropertyName)
        End If
    End Sub

    Private Sub Edit_Spin(sender As Object, e As DevExpress.XtraEditors.Controls.SpinEventArgs) Handles ProductButtonEdit.Spin, ProductClassLookup.Spin, PriceCodeButtonEdit.Spin, NumberEdit.Spin, DescriptionText.Spin, ReferenceText.Spin, InstructionsButtonEdit.Spin
        ' Marking the spin as handled stops the mouse wheel from changing the editor's value.
        ' Instead, each wheel step scrolls the grid by three rows.
        e.Handled = True
        Dim ScrollView As OurAdvBandedGridView = View
        'Workaround for DevExpress.got msg There is no current row.
        ScrollView.TopRowIndex += If(e.IsSpinUp, -3, 3)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        ' The grid is resized to fill the whole control before the base resize logic runs.
        Grid.Size = Me.Size
        MyBase.OnResize(e)
    End Sub

End Class
End Namespace
