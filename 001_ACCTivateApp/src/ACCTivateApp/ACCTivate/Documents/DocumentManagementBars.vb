Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Documents

    ''' <summary>
    ''' The button bars of one document type (DocType), as stored in tbDocumentMgmtBar. Subclasses
    ''' say how a bar is built, which system bars exist and which columns their summaries use.
    ''' </summary>
    Public MustInherit Class DocumentManagementBars
        Inherits ObservableCollection(Of DocumentManagementBar)
        Implements ACCTivateAppInterfaces.IDocumentManagementBars

        Protected m_Table As DataTable
        Private m_Session As Session
        Private m_Deleted As New List(Of DocumentManagementBar)
        Private m_QuickFilters As New AdhocFilters

        ''' <summary>
        ''' Loads the bars stored for this document type, oldest first.
        ''' </summary>
        Public Sub New(ByVal Session As Session)
            Me.New(Session, Nothing)
        End Sub

        ''' <summary>
        ''' Builds one bar for each row of the table, which must have the tbDocumentMgmtBar columns.
        ''' Without a table, the bars stored for DocType are read.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal Table As DataTable)
            m_Session = Session
            If Table Is Nothing Then
                Dim Cmd As New SqlCommand("SELECT * FROM tbDocumentMgmtBar WHERE DocType = @DocType ORDER BY CreatedDate")
                Cmd.Parameters.Add("@DocType", SqlDbType.VarChar).Value = DocType
                Table = Session.Connections.ReturnDataTable(Cmd, "tbDocumentMgmtBar", False)
            End If
            m_Table = Table
            For Each Row As DataRow In m_Table.Select()
                NewBar(Row)
            Next
        End Sub

        Public ReadOnly Property Session As Session
            Get
                Return m_Session
            End Get
        End Property

        Public ReadOnly Property QuickFilters As AdhocFilters
            Get
                Return m_QuickFilters
            End Get
        End Property

        Public MustOverride ReadOnly Property DocType As String
        Public MustOverride Function NewBar() As DocumentManagementBar
        Public MustOverride Function NewBar(ByVal Row As DataRow) As DocumentManagementBar
        Public MustOverride Function LoadSystemBar(ByVal GUID As Guid) As DocumentManagementBar
        Public MustOverride Function Clone() As DocumentManagementBars
        Public MustOverride ReadOnly Property FieldValueList As FieldValueList
        Public MustOverride ReadOnly Property SummaryColumnExpressions As String
        Public MustOverride ReadOnly Property SummaryColumnList As String()
        Public MustOverride ReadOnly Property IncludeColumns As String()
        Public MustOverride ReadOnly Property ExcludeColumns As String()

        ''' <summary>
        ''' Called by a bar marked as deleted. It leaves the collection, and Update still deletes
        ''' its row.
        ''' </summary>
        Friend Sub RemoveInternal(ByVal Bar As DocumentManagementBar)
            If Remove(Bar) Then m_Deleted.Add(Bar)
        End Sub

        ''' <summary>
        ''' Saves every bar and every bar removed since the last save, in one transaction.
        ''' </summary>
        Public Sub Update()
            Dim Statements As New ArrayList
            For Each Bar As DocumentManagementBar In m_Deleted.Concat(Me)
                Bar.GenerateUpdateStatements(Statements)
            Next
            Session.Connections.ExecuteADODotNetCommands(Statements, True)
            m_Deleted.Clear()
        End Sub

        ''' <summary>
        ''' Keeps every second item of a "code,text,code,text" list: "Q,Quoted,B,Booked" gives
        ''' "Quoted,Booked".
        ''' </summary>
        Protected Shared Function ValuesOnly(ByVal CodesAndValues As String) As String
            Dim Items() As String = CodesAndValues.Split(","c)
            Return String.Join(",", Enumerable.Range(0, Items.Length \ 2).Select(Function(i) Items(2 * i + 1)))
        End Function

    End Class

End Namespace
