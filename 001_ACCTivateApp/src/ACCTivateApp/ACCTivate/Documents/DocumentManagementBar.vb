Imports System.Collections.Generic
Imports System.Text
Imports System.Collections.ObjectModel
Imports ACCTivateApp.ACCTivate.Tables

#Region "View Defintion"
#End Region

Namespace ACCTivateApp.ACCTivate.Documents

    Partial Public MustInherit Class DocumentManagementBar
        Inherits ObservableCollection(Of DocumentManagementButton)
        Implements ACCTivateAppInterfaces.IDocumentManagementBar


#Region "Member variables"
        Protected m_Session As Session
        Protected m_Parent As DocumentManagementBars
        Protected m_Row As tbDocumentMgmtBarDataRow
        ''' <summary>
        ''' Buttons waiting for their per-button grid options to be deleted. The order bar's
        ''' CollectionChanged handler adds each button it sees removed. GenerateUpdateStatements
        ''' turns every queued button into a DELETE and then empties the list.
        ''' </summary>
        Protected m_MarkedAsDeleted As New List(Of DocumentManagementButton)
#End Region

        ''' <summary>
        ''' Names the XML root element. The Definition getter writes this root and the setter
        ''' selects "/root/Button" under it, so a definition stored under any other root loads with
        ''' no buttons.
        ''' </summary>
        Protected MustOverride ReadOnly Property RootElement() As String
        Public MustOverride Function NewButton() As DocumentManagementButton
        ''' <summary>
        ''' Factory the Definition setter calls once for each Button node it finds, so a subclass
        ''' decides the concrete button type.
        ''' </summary>
        Protected MustOverride Function NewButton(ByVal Parser As XPathParser, Nav As Xml.XPath.XPathNavigator) As DocumentManagementButton

        ''' <summary>
        ''' Wraps the row and then assigns Definition, which parses the stored XML and fills the
        ''' collection. The setter calls the overridden RootElement and NewButton while this base
        ''' constructor is still running, so those overrides must not depend on state the derived
        ''' constructor sets up.
        ''' </summary>
        Public Sub New(Parent As DocumentManagementBars, Row As DataRow)
            Me.m_Parent = Parent
            Me.m_Session = Parent.Session
            Me.m_Row = New tbDocumentMgmtBarDataRow(Row)
            Definition = CStr(m_Row("Definition"))
        End Sub

        ''' <summary>
        ''' Builds and adds a fresh row to Table, then runs the row-based constructor so the XML
        ''' definition is parsed into buttons straight away.
        ''' </summary>
        Public Sub New(Parent As DocumentManagementBars, Table As DataTable, Description As String, XmlDefinition As String)
            Me.New(Parent, ToRow(Table, Parent.DocType, Parent.Session.User.LogonID, Description, XmlDefinition))
        End Sub

        ''' <summary>
        ''' Fills a new row with a fresh GUID and marks it Custom. Created and updated values are
        ''' copied from the same Now() and LogonID so they match exactly. The row is added to Table
        ''' before it is returned, so it enters the table in the Added state.
        ''' </summary>
        Private Shared Function ToRow(Table As DataTable, DocType As String, LogonID As String, Description As String, XmlDefinition As String) As DataRow
            Dim Row = Table.NewRow

            Row("GUIDDocumentMgmtBar") = Guid.NewGuid
            Row("DocType") = DocType
            Row("Description") = Description
            Row("Definition") = XmlDefinition
            Row("Custom") = True
            Row("UpdatedDate") = Now()
            Row("UpdatedBy") = LogonID
            Row("CreatedDate") = Row("UpdatedDate")
            Row("CreatedBy") = Row("UpdatedBy")

            Table.Rows.Add(Row)

            Return Row
        End Function



        Public ReadOnly Property Row() As DataRow
            Get
                Return Me.m_Row.DataRow
            End Get
        End Property

        Public Property GUIDDocumentMgmtBar As String
            Get
                Return m_Row.GUIDDocumentMgmtBar
            End Get
            Set(Value As String)
                m_Row.GUIDDocumentMgmtBar = Value
            End Set
        End Property

        Public Property Session() As Session
            Get
                Return m_Session
            End Get
            Set(ByVal Value As Session)
                m_Session = Value
            End Set
        End Property

        ''' <summary>
        ''' Explicit interface member. The DirectCast throws InvalidCastException for any ISession
        ''' that is not a Session.
        ''' </summary>
        Private Property Session1 As ACCTivateAppInterfaces.ISession Implements ACCTivateAppInterfaces.IDocumentManagementBar.Session
            Get
                Return m_Session
            End Get
            Set(value As ACCTivateAppInterfaces.ISession)
                m_Session = DirectCast(value, Session)
            End Set
        End Property

        Private ReadOnly Property Count1() As Integer Implements ACCTivateAppInterfaces.IDocumentManagementBar.Count
            Get
                Return Count
            End Get
        End Property

        Private ReadOnly Property Button1(Index As Integer) As ACCTivateAppInterfaces.IDocumentManagementButton Implements ACCTivateAppInterfaces.IDocumentManagementBar.Item
            Get
                Return MyBase.Item(Index)
            End Get
        End Property

        ''' <summary>
        ''' Index is passed straight to the collection indexer, so an out-of-range index throws
        ''' instead of returning Nothing.
        ''' </summary>
        Public Function Button(ByVal Index As Integer) As DocumentManagementButton
            Return MyBase.Item(Index)
        End Function


        Private Sub Clear1() Implements ACCTivateAppInterfaces.IDocumentManagementBar.Clear
            Clear()
        End Sub

        Private Function NewButton1() As ACCTivateAppInterfaces.IDocumentManagementButton Implements ACCTivateAppInterfaces.IDocumentManagementBar.NewButton
            Return NewButton()
        End Function

        Private Sub Add1(Button As ACCTivateAppInterfaces.IDocumentManagementButton) Implements ACCTivateAppInterfaces.IDocumentManagementBar.Add
            MyBase.Add(DirectCast(Button, DocumentManagementButton))
        End Sub

        Private Sub RemoveAt1(Index As Integer) Implements ACCTivateAppInterfaces.IDocumentManagementBar.RemoveAt
            MyBase.RemoveAt(Index)
        End Sub


        ''' <summary>
        ''' Linear scan comparing each button's string GUID parsed back to a Guid. The first match
        ''' wins and Nothing comes back when none match.
        ''' </summary>
        Public Function FindByGUID(ByVal GUID As Guid) As DocumentManagementButton
            For Each B In Me
                If ToGuid(B.GUID).Equals(GUID) Then Return B
            Next
            Return Nothing
        End Function

        Private Function FindByGUID1(GUID As String) As ACCTivateAppInterfaces.IDocumentManagementButton Implements ACCTivateAppInterfaces.IDocumentManagementBar.FindByGUID
            Return FindByGUID(ToGuid(GUID))
        End Function


        Private Function IndexOf1(Button As ACCTivateAppInterfaces.IDocumentManagementButton) As Integer Implements ACCTivateAppInterfaces.IDocumentManagementBar.IndexOf
            Return MyBase.IndexOf(DirectCast(Button, DocumentManagementButton))
        End Function

        ''' <summary>
        ''' Moving to the same index, or to one outside 0..Count-1, does nothing. Otherwise MoveItem
        ''' shifts the buttons in between and raises a Move change. For example, with 5 buttons,
        ''' moving index 4 to 0 pushes the old 0–3 to 1–4.
        ''' </summary>
        Public Sub ButtonSetIndexOf(Button As DocumentManagementButton, NewIndex As Integer)
            Dim OldIndex = MyBase.IndexOf(Button)
            If OldIndex <> NewIndex AndAlso NewIndex >= 0 AndAlso NewIndex < Count Then
                MoveItem(OldIndex, NewIndex)
            End If
        End Sub

        Private Sub ButtonSetIndexOf(Button As ACCTivateAppInterfaces.IDocumentManagementButton, NewIndex As Integer) Implements ACCTivateAppInterfaces.IDocumentManagementBar.ButtonSetIndexOf
            ButtonSetIndexOf(DirectCast(Button, DocumentManagementButton), NewIndex)
        End Sub

        Property Description() As String
            Get
                Return Me.m_Row.Description
            End Get
            Set(ByVal Value As String)
                Me.m_Row.Description = CStr2(Value)
            End Set
        End Property

        ''' <summary>
        ''' Serialised on demand from the current buttons, so it always reflects in-memory edits.
        ''' For example, two buttons under root OrderManagement give
        ''' "&lt;OrderManagement&gt;&lt;Button&gt;…&lt;/Button&gt;&lt;Button&gt;…&lt;/Button&gt;&lt;/OrderManagement&gt;".
        ''' Each button is appended through its ToString, which returns its own Definition.
        ''' </summary>
        Public Property Definition() As String
            Get
                Dim x As New System.Text.StringBuilder()

                x.Append("<" & RootElement & ">")

                For Each B In Me
                    x.Append(B)
                Next

                x.Append("</" & RootElement & ">")

                Return x.ToString
            End Get

            Set(ByVal Value As String)
                Dim P As New XPathParser(Value)
                ' Clear raises a Reset change, not Remove. Buttons dropped by reloading a
                ' definition are therefore not queued in m_MarkedAsDeleted by the order bar's
                ' handler.
                Clear()
                Dim I = P.Select("/" & RootElement & "/Button")
                While I.MoveNext
                    Dim B = NewButton(P, I.Current)
                    MyBase.Add(B)
                End While
            End Set
        End Property


        ''' <summary>
        ''' BeginUpdate and EndUpdate bracket the rebuild. EndUpdate sits in Finally so the control
        ''' is not left suspended if appending a button throws.
        ''' </summary>
        Public Overridable Sub CreateButtons(ButtonBar As ButtonBarControl)

            ButtonBar.BeginUpdate()
            Try
                ButtonBar.ClearButtons()
                For Each B In Me
                    ButtonBar.AppendButton(B)
                Next
            Finally
                ButtonBar.EndUpdate()
            End Try
        End Sub

        Private Sub CreateButtons(ButtonBar As Object) Implements ACCTivateAppInterfaces.IDocumentManagementBar.CreateButtons
            CreateButtons(DirectCast(ButtonBar, ButtonBarControl))
        End Sub


        ''' <summary>
        ''' Joins the per-button queries into one statement. No queries give "" and one query is
        ''' returned unwrapped. Three queries give "SELECT q1.*, q2.*, q3.* FROM (c1) q1 CROSS JOIN
        ''' (c2) q2 CROSS JOIN (c3) q3".
        ''' </summary>
        Private Function PivotQueries(Commands As List(Of String)) As String

            If Commands.Count = 0 Then
                Return ""
            ElseIf Commands.Count = 1 Then
                Return Commands(0)
            End If

            Dim Query As New Text.StringBuilder

            Query.Append("SELECT ")
            ' Aliases are numbered from 1 here, and from I + 1 in the FROM loop below, so q1..qN
            ' line up in both lists.
            For I = 1 To Commands.Count
                If I = 1 Then
                Else
                    Query.Append(", ")
                End If
                Query.Append("q" & I & ".*")
            Next
            For I = 0 To Commands.Count - 1
                If I > 0 Then
                    Query.Append(" CROSS JOIN ")
                Else
                    Query.Append(" FROM ")
                End If
                Query.Append("(")
                Query.Append(Commands(I))
                Query.Append(")")
                Query.Append(" q" & I + 1)
            Next

            Return Query.ToString
        End Function

        ''' <summary>
        ''' One summary query per button, in button order, so the aliases q1, q2… follow the bar's
        ''' button order.
        ''' </summary>
        Public Function GetSummaryQuery(Columns As String) As String

            Dim Commands As New List(Of String)

            For Each B In Me
                Commands.Add(B.GetSummaryQuery(Columns))
            Next

            Return PivotQueries(Commands)
        End Function

        ''' <summary>
        ''' Only deleted or custom bars produce statements; others add nothing. UpdateRow runs first
        ''' so the row carries the current Definition. The grid-option DELETEs, keyed by each queued
        ''' button's GUID, are added and the queue cleared only when the row produced a statement.
        ''' Otherwise the queue is kept for a later update.
        ''' </summary>
        Public Overridable Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
            If MarkedAsDeleted(Me.m_Row.DataRow) OrElse m_Row.Custom Then
                UpdateRow()
                Dim Statement = Me.m_Row.GenerateUpdateStatement(False)
                If Statement IsNot Nothing Then
                    Statements.Add(Statement)
                    For Each B In m_MarkedAsDeleted
                        Statements.Add(New SqlClient.SqlCommand("DELETE FROM tbUserOption WHERE [Option] = 'fOrderMgmt.Grid." & ToStringGuid(B.GUID) & "'"))
                    Next
                    m_MarkedAsDeleted.Clear()
                End If

            End If
        End Sub

        Public Overridable Sub UpdateRow()
            ' A deleted row is left alone so its Definition and audit fields are not touched.
            If Me.m_Row.MarkedAsDeleted Then Exit Sub


            ' The definition is rebuilt and compared with the stored text so that an unchanged bar
            ' does not flip its row to Modified.
            Dim Definition = Me.Definition

            'Only change things if there are changes to make.

            If Definition <> m_Row.Definition Then
                Me.m_Row.Definition = Definition
            End If
            ' Stamps UpdatedDate and UpdatedBy only for a Modified row. Newly added rows keep the
            ' values ToRow set.
            If Common.IsIn(Me.m_Row.DataRow.RowState, DataRowState.Modified) Then
                Me.m_Row.UpdatedDate = Now()
                Me.m_Row.UpdatedBy = Me.Session.User.LogonID
            End If

        End Sub

        ''' <summary>
        ''' Collects this bar's statements and hands the whole list to the session's connections to
        ''' execute in one call.
        ''' </summary>
        Public Overridable Sub Update()
            Dim A = New ArrayList


            GenerateUpdateStatements(A)
            Me.Session.Connections.ExecuteADODotNetCommands(A, True)
        End Sub

        ''' <summary>
        ''' Marks the row deleted and then removes the bar from its parent's list. The row stays
        ''' available so GenerateUpdateStatements can still emit its delete.
        ''' </summary>
        Public Sub MarkAsDeleted()
            Me.m_Row.MarkAsDeleted()
            Me.m_Parent.RemoveInternal(Me)
        End Sub

        Public ReadOnly Property InDatabase As Boolean
            Get
                Return Me.m_Row.InDatabase
            End Get
        End Property

        Public Overridable ReadOnly Property Parent() As DocumentManagementBars
            Get
                Return Me.m_Parent
            End Get
        End Property

        Public Property Custom() As Boolean
            Get
                Return m_Row.Custom
            End Get
            Set(value As Boolean)
                m_Row.Custom = value
            End Set
        End Property

        Public ReadOnly Property Modified As Boolean
            Get
                ' Reading Modified calls UpdateRow first, so it syncs Definition and may stamp
                ' UpdatedDate and UpdatedBy as a side effect.
                UpdateRow()
                Return Me.m_Row.DataRow.RowState <> DataRowState.Unchanged
            End Get
        End Property

        Public ReadOnly Property IsSystemBar() As Boolean
            Get
                ' Parses this bar's GUID string and asks OrderManagementBars whether it identifies
                ' a system bar.
                Return OrderManagementBars.IsSystemBar(ToGuid(GUIDDocumentMgmtBar))
            End Get
        End Property
    End Class
End Namespace
