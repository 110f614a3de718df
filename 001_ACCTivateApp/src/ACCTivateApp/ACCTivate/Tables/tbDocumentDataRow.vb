' Wraps one DataRow of the tbDocument table, keyed by GUIDDocument, exposing file details, a link
' to another record and the file contents as a byte array. A wrapper gets its row from a new
' in-memory table, from a caller's table or from an existing DataRow, often one loaded by the
' query helpers. Those helpers look rows up by document key, by link key or by link type, splicing
' the requested column list into a Select text. Property setters cut strings to fixed lengths and
' convert GUID text, and pending edits become SQL commands that SQLModifyGenerator keys on
' GUIDDocument.
Imports System.Windows

Namespace ACCTivateApp.ACCTivate.Tables

    Public Class tbDocumentDataRow

        Inherits TableRow

        ''' <summary>
        ''' Column list for lighter queries; it leaves out Note and DocumentData, so rows loaded
        ''' with it lack those columns and the Note and DocumentData properties cannot be used on
        ''' them.
        ''' </summary>
        Public Shadows Const SmallColumns = "[GUIDDocument], [GUIDLink], [LinkType], [FileName], [FileExtension], [FileSize], [Description], [DateAdded], [AddedBy]"


        Private Const TABLE_NAME = "tbDocument"

        ''' <summary>
        ''' In-memory schema; DocumentData holds the raw file bytes as a Byte array column, and only
        ''' the key column gets a default.
        ''' </summary>
        Public Shared Function NewTable() As DataTable
            NewTable = New DataTable(TABLE_NAME)

            NewTable.Columns.Add("GUIDDocument", GetType(System.Guid))
            NewTable.Columns("GUIDDocument").DefaultValue = System.Guid.Empty
            NewTable.Columns.Add("GUIDLink", GetType(System.Guid))
            NewTable.Columns.Add("LinkType", GetType(String))
            NewTable.Columns.Add("FileName", GetType(String))
            NewTable.Columns.Add("FileExtension", GetType(String))
            NewTable.Columns.Add("FileSize", GetType(Integer))
            NewTable.Columns.Add("Description", GetType(String))
            NewTable.Columns.Add("Note", GetType(String))
            NewTable.Columns.Add("DateAdded", GetType(DateTime))
            NewTable.Columns.Add("AddedBy", GetType(String))
            NewTable.Columns.Add("DocumentData", GetType(Byte()))

        End Function

        ''' <summary>
        ''' The always-false condition returns the table's columns from the database with no rows.
        ''' </summary>
        Public Shared Function NewTable(Session As Session) As DataTable
            NewTable = Session.Connections.ReturnDataTable("SELECT * FROM [tbDocument] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Builds a standalone one-row table so the new row is attached before any property is set.
        ''' </summary>
        Public Sub New()
            Dim MyTable As DataTable = NewTable()
            m__Row = MyTable.NewRow
            MyTable.Rows.Add(m__Row)
        End Sub

        Public Sub New(Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps the given row itself, so edits through the properties change that row in its own
        ''' table.
        ''' </summary>
        Public Sub New(Row As DataRow)
            m__Row = Row
        End Sub


        ''' <summary>
        ''' The WHERE clause uses the row's current GUIDDocument value, so the command targets
        ''' whatever key the row holds when this is called.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDDocument]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDDocument")), AcceptChanges)
        End Function

        Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDDocument]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDDocument")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Adds one command per row to the caller's list in table order and skips any row for which
        ''' the generator returns Nothing.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
            Dim MyCommand As SqlClient.SqlCommand
            For Each m__Row As DataRow In Table.Rows
                MyCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
                If MyCommand IsNot Nothing Then
                    Statements.Add(MyCommand)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Each wrapper shares its row with the table rather than copying it.
        ''' </summary>
        Public Shared Function CollectionFromTable(Table As DataTable) As Collections.ObjectModel.ObservableCollection(Of tbDocumentDataRow)
            CollectionFromTable = New Collections.ObjectModel.ObservableCollection(Of tbDocumentDataRow)
            For Each m__Row As DataRow In Table.Rows
                CollectionFromTable.Add(New tbDocumentDataRow(m__Row))
            Next
        End Function

        ''' <summary>
        ''' Passes Nothing through, so a key that matched no row gives Nothing instead of a wrapper.
        ''' </summary>
        Public Shared Function FromDataRow(Row As DataRow) As tbDocumentDataRow
            If Row Is Nothing Then
                Return Nothing
            Else
                Return New tbDocumentDataRow(Row)
            End If

        End Function

        ''' <summary>
        ''' Starts a standalone row and assigns the key through the setter, which converts the text
        ''' to a Guid.
        ''' </summary>
        Public Sub New(Connections As Connections, GUIDDocument As String)
            MyClass.New()
            Me.GUIDDocument = GUIDDocument
        End Sub

        ''' <summary>
        ''' Loads every column, including the file bytes, so a full document row is read.
        ''' </summary>
        Public Shared Function OpenByGUIDDocument(Connections As Connections, GUIDDocument As String) As tbDocumentDataRow
            Return FromDataRow(OpenDataRowByGUIDDocument(Connections, "*", GUIDDocument))
        End Function

        Public Shared Function OpenDataRowByGUIDDocument(Connections As Connections, Columns As String, GUIDDocument As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDDocumentQuery(Connections, Columns, GUIDDocument), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByGUIDDocument(Connections As Connections, Columns As String, GUIDDocument As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDDocumentQuery(Connections, Columns, GUIDDocument), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDDocumentQuery(Connections As Connections, Columns As String, GUIDDocument As String) As String
            Return "Select " & Columns & " From [tbDocument] Where [GUIDDocument]" & SQLIsEqualTo(GUIDDocument) & ""
        End Function

        ''' <summary>
        ''' One linked record can own many documents, so this returns a table that can hold any
        ''' number of rows instead of a single DataRow.
        ''' </summary>
        Public Shared Function OpenDataTableByGUIDLink(Connections As Connections, Columns As String, GUIDLink As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDLinkQuery(Connections, Columns, GUIDLink), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDLinkQuery(Connections As Connections, Columns As String, GUIDLink As String) As String
            Return "Select " & Columns & " From [tbDocument] Where [GUIDLink]" & SQLIsEqualTo(GUIDLink) & ""
        End Function

        ''' <summary>
        ''' Returns every document with the given link type, in a table.
        ''' </summary>
        Public Shared Function OpenDataTableByLinkType(Connections As Connections, Columns As String, LinkType As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByLinkTypeQuery(Connections, Columns, LinkType), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByLinkTypeQuery(Connections As Connections, Columns As String, LinkType As String) As String
            Return "Select " & Columns & " From [tbDocument] Where [LinkType]" & SQLIsEqualTo(LinkType) & ""
        End Function

        '''''''''''''''''''''''''''
        'BEGIN Field definitions:


        Public Overridable Property GUIDDocument() As String
            Get
                ' Concatenating with "" gives an empty string instead of Nothing for an empty key.
                Return "" & Common.ToAdodbGuid(m__Row("GUIDDocument"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDDocument") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property GUIDLink() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDLink"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDLink") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property

        ''' <summary> L literature, and D document
        ''' </summary>
        Public Overridable Property LinkType() As String
            Get
                Return "" & m__Row("LinkType")
            End Get
            Set(ByVal Value As String)
                ' Stores only the first character, so a value such as "Document" is saved as "D".
                m__Row("LinkType") = Left(Value, 1)
            End Set
        End Property

        Public Overridable Property FileName() As String
            Get
                Return "" & m__Row("FileName")
            End Get
            Set(ByVal Value As String)
                m__Row("FileName") = Left(Value, 255)
            End Set
        End Property

        Public Overridable Property FileExtension() As String
            Get
                Return "" & m__Row("FileExtension")
            End Get
            Set(ByVal Value As String)
                ' Allows up to 255 characters, the same limit as FileName.
                m__Row("FileExtension") = Left(Value, 255)
            End Set
        End Property

        Public Overridable Property FileSize() As Object
            Get
                Return Common.NothingIfNull(m__Row("FileSize"))
            End Get
            Set(ByVal Value As Object)
                ' The column is Integer, but the property is Object so that an empty size can be
                ' stored; NumericOrEmpty decides what is written.
                m__Row("FileSize") = NumericOrEmpty(Value, TABLE_NAME, "FileSize")
            End Set
        End Property

        Public Overridable Property Description() As String
            Get
                Return "" & m__Row("Description")
            End Get
            Set(ByVal Value As String)
                m__Row("Description") = Left(Value, 255)
            End Set
        End Property

        Public Overridable Property Note() As String
            Get
                Return "" & m__Row("Note")
            End Get
            Set(ByVal Value As String)
                ' No length limit, unlike the other string setters.
                m__Row("Note") = Value
            End Set
        End Property

        Public Overridable Property DateAdded() As Object
            Get
                Return Common.NothingIfNull(m__Row("DateAdded"))
            End Get
            Set(ByVal Value As Object)
                m__Row("DateAdded") = DateOrEmpty(Value, TABLE_NAME, "DateAdded")
            End Set
        End Property

        Public Overridable Property AddedBy() As String
            Get
                Return "" & m__Row("AddedBy")
            End Get
            Set(ByVal Value As String)
                ' Keeps only the first three characters, so "ABCD" is stored as "ABC".
                m__Row("AddedBy") = Left(Value, 3)
            End Set
        End Property

        Public Overridable Property DocumentData() As Byte()
            Get
                ' CType turns the stored value back into a Byte array; when NothingIfNull yields
                ' Nothing for an empty column, the property returns Nothing instead of an empty
                ' array.
                Return CType(Common.NothingIfNull(m__Row("DocumentData")), Byte())
            End Get
            Set(ByVal Value As Byte())
                ' The array is stored in the row as given, with no size check or conversion.
                m__Row("DocumentData") = Value
            End Set
        End Property
        'END Field definitions:
        '''''''''''''''''''''''''


    End Class

End Namespace
