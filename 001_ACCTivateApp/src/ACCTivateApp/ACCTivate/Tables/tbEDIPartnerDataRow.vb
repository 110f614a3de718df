' Wraps one row of the tbEDIPartner table in typed properties and builds the SQL to read or save
' it. A row comes from one of three places: the blank in-memory table built by NewTable, an empty
' schema read from the database, or an existing DataRow passed in from a query. Every property
' reads and writes the shared m__Row field, so several wrappers over the same DataRow see each
' other's edits. Lookups build a SELECT by GUIDPartner, run it through Connections and wrap the
' result. The update methods hand the row and a GUIDPartner WHERE clause to SQLModifyGenerator.
Imports System.Collections.ObjectModel
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.Tables.SQLBuilder
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables

        Partial Public Class tbEDIPartnerDataRow
            Inherits TableRow

            ' note: this is declared inside this Partial Class so that can be easily copied/pasted whenever necessary
            Public Const SmallColumns As String = "[GUIDPartner], [PartnerIDQualifier], [PartnerID], [PartnerName], [PartnerVendorID], [PartnerType], " & _
                "[OurIDQualifier], [OurID], [MailBoxInPath], [MailBoxInFileMask], [MailBoxInFileExt], [MailBoxOutPath], [MailBoxOutFileMask], [MailBoxOutFileExt], " & _
                "[FTPEnabled], [EDIServiceProvider], [FTPUser], [FTPPassword], [FTPServerIn], [FTPServerOut], [Usage], [ConsolidateShipments], [ICN]"

            ''' <summary>
            ''' Used both as the DataTable name and as the target table of generated updates; the
            ''' SELECT texts below spell the table name out instead of using this constant, so a
            ''' rename must touch both.
            ''' </summary>
            Private Const TABLE_NAME As String = "tbEDIPartner"

            ' Static
            Public Shared Function NewTable() As DataTable

                ' Builds the schema offline, with no database round trip; the columns match
                ' SmallColumns in name and order.
                NewTable = New DataTable(TABLE_NAME)

                ' Columns given a DefaultValue start each new row with that value; the mailbox,
                ' EDIServiceProvider, FTP login and server, and ICN columns have none and start as
                ' DBNull, which the string getters read as an empty string.
                NewTable.Columns.Add("GUIDPartner", GetType(Guid))
                NewTable.Columns("GUIDPartner").DefaultValue = Guid.Empty
                NewTable.Columns.Add("PartnerIDQualifier", GetType(String))
                NewTable.Columns("PartnerIDQualifier").DefaultValue = ""
                NewTable.Columns.Add("PartnerID", GetType(String))
                NewTable.Columns("PartnerID").DefaultValue = ""
                NewTable.Columns.Add("PartnerName", GetType(String))
                NewTable.Columns("PartnerName").DefaultValue = ""
                NewTable.Columns.Add("PartnerVendorID", GetType(String))
                NewTable.Columns("PartnerVendorID").DefaultValue = ""
                NewTable.Columns.Add("PartnerType", GetType(String))
                NewTable.Columns("PartnerType").DefaultValue = ""
                NewTable.Columns.Add("OurIDQualifier", GetType(String))
                NewTable.Columns("OurIDQualifier").DefaultValue = ""
                NewTable.Columns.Add("OurID", GetType(String))
                NewTable.Columns("OurID").DefaultValue = ""
                NewTable.Columns.Add("MailBoxInPath", GetType(String))
                NewTable.Columns.Add("MailBoxInFileMask", GetType(String))
                NewTable.Columns.Add("MailBoxInFileExt", GetType(String))
                NewTable.Columns.Add("MailBoxOutPath", GetType(String))
                NewTable.Columns.Add("MailBoxOutFileMask", GetType(String))
                NewTable.Columns.Add("MailBoxOutFileExt", GetType(String))
                NewTable.Columns.Add("FTPEnabled", GetType(Boolean))
                NewTable.Columns("FTPEnabled").DefaultValue = False
                NewTable.Columns.Add("EDIServiceProvider", GetType(String))
                NewTable.Columns.Add("FTPUser", GetType(String))
                NewTable.Columns.Add("FTPPassword", GetType(String))
                NewTable.Columns.Add("FTPServerIn", GetType(String))
                NewTable.Columns.Add("FTPServerOut", GetType(String))
                NewTable.Columns.Add("Usage", GetType(String))
                NewTable.Columns("Usage").DefaultValue = ""
                NewTable.Columns.Add("ConsolidateShipments", GetType(Boolean))
                ' A new row therefore starts with consolidation on, while FTPEnabled starts off
                ' False.
                NewTable.Columns("ConsolidateShipments").DefaultValue = True
                NewTable.Columns.Add("ICN", GetType(Int32))

                Return NewTable

            End Function

            ' Static
            Public Shared Function NewTable(Session As Session) As DataTable

                ' The condition 1 = 0 is never true, so the query returns the server's column
                ' schema with no rows; use this when the database's column types are wanted
                ' instead of the hand-built ones.
                Return Session.Connections.ReturnDataTable("SELECT * FROM [tbEDIPartner] WHERE 1 = 0", TABLE_NAME,False)

            End Function

            ' for when creating a new row
            Public Sub New()
                ' Adding the row to a private table gives it an owning table and RowState Added,
                ' instead of leaving it Detached as NewRow alone would.
                Dim wtb As DataTable = NewTable()
                m__Row = wtb.NewRow
                wtb.Rows.Add(m__Row)
            End Sub

            ' for when creating a new row and adding it to the table
            Public Sub New(Table As DataTable)
                ' The caller's table owns the new row, so it must already have this table's
                ' columns for the property setters to work.
                m__Row = Table.NewRow
                Table.Rows.Add(m__Row)
            End Sub

            ' for when you already have a row (ie; created from a collection or query)
            Public Sub New(Row As DataRow)

                ' set the row
                m__Row = Row

            End Sub

            Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlCommand

                ' The WHERE clause keys on the row's current GUIDPartner value; SQLModifyGenerator
                ' decides what kind of statement comes back, or whether Nothing does.
                Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDPartner]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPartner")), AcceptChanges)

            End Function

            Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlCommand

                ' Same as GenerateUpdateStatement but for a bare DataRow, so a table loaded
                ' elsewhere can be saved without wrapping each row first.
                Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDPartner]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPartner")), AcceptChanges)

            End Function

            Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional AcceptChanges As Boolean = False)

                ' Rows are visited in table order and their commands appended to the caller's
                ' Statements list in that order; a row that yields Nothing adds no entry.
                For Each tRow As DataRow In Table.Rows

                    Dim wtr As SqlCommand = GenerateUpdateStatementForRow(tRow, AcceptChanges)
                    If Not (wtr Is Nothing) Then Statements.Add(wtr)

                Next

            End Sub

            Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbEDIPartnerDataRow)
                ' Each wrapper holds the table's own DataRow, not a copy, so edits through the
                ' collection change the table; an empty table gives an empty collection.
                Dim tColl As New ObservableCollection(Of tbEDIPartnerDataRow)
                For Each tRow As DataRow In Table.Rows
                    tColl.Add(New tbEDIPartnerDataRow(tRow))
                Next
                Return tColl
            End Function

            Public Shared Function FromDataRow(Row As DataRow) As tbEDIPartnerDataRow
                ' Passing Nothing through means a lookup that yields no row gives Nothing instead
                ' of a wrapper around a missing row.
                If Row Is Nothing Then
                    Return Nothing
                Else
                    Return New tbEDIPartnerDataRow(Row)
                End If
            End Function

            Public Sub New(Connections As Connections, GUIDPartner As String)

                ' Builds a fresh in-memory row and sets only its key; nothing is read from the
                ' database here, so every other column keeps NewTable's defaults.
                Me.New()

                ' map in the primary key
                Me.GUIDPartner = GUIDPartner

            End Sub

            ' Static
            Public Shared Function OpenByGUIDPartner(Connections As Connections, GUIDPartner As String) As tbEDIPartnerDataRow

                ' Selects with "*", so the row carries whatever columns the database table has
                ' rather than only SmallColumns.
                Return FromDataRow(OpenDataRowByGUIDPartner(Connections, "*", GUIDPartner))

            End Function

            Public Shared Function OpenDataRowByGUIDPartner(Connections As Connections, Columns As String, GUIDPartner As String) As DataRow

                ' Yields a single DataRow; OpenDataTableByGUIDPartner runs the same query but
                ' returns the whole result table.
                Return Connections.ReturnDataRow(GetOpenByGUIDPartnerQuery(Connections, Columns, GUIDPartner), TABLE_NAME)

            End Function

            ' Static
            Public Shared Function OpenDataTableByGUIDPartner(Connections As Connections, Columns As String, GUIDPartner As String) As DataTable

                Return Connections.ReturnDataTable(GetOpenByGUIDPartnerQuery(Connections, Columns, GUIDPartner),TABLE_NAME, False)

            End Function

            ' Static
            Public Shared Function GetOpenByGUIDPartnerQuery(Connections As Connections, Columns As String, GUIDPartner As String) As String

                ' Columns is inserted as written, for example "*" or SmallColumns; the text from
                ' SQLIsEqualTo is appended straight after the bracketed column name to form the
                ' condition.
                Return "Select " & Columns & " From [tbEDIPartner] Where [GUIDPartner]" & SQLIsEqualTo(GUIDPartner) & ""

            End Function

            Public Overridable Property GUIDPartner As String

                Get

                    ' The column holds a Guid that ToAdodbGuid turns into text; prefixing "" makes
                    ' a Nothing or DBNull result read as an empty string.
                    Return "" & ToAdodbGuid(m__Row("GUIDPartner"))

                End Get
                Set(value As String)

                    ' The text is converted back by ToAdoDotNetGuid before storing, because the
                    ' column type is Guid.
                    m__Row("GUIDPartner") = ToAdoDotNetGuid(value)

                End Set

            End Property


            Public Overridable Property PartnerIDQualifier As String

                Get

                    ' Prefixing "" makes a DBNull column read as an empty string, the pattern
                    ' every string getter in this class follows.
                    Return "" & m__Row("PartnerIDQualifier")

                End Get
                Set(value As String)

                    ' Left keeps at most 2 characters, so "ABC" is stored as "AB"; each string
                    ' setter truncates to its own width in the same way instead of raising an
                    ' error.
                    m__Row("PartnerIDQualifier") = Left(value, 2)

                End Set

            End Property


            Public Overridable Property PartnerID As String

                Get

                    Return "" & m__Row("PartnerID")

                End Get
                Set(value As String)

                    ' Cut to 15 characters, so a 17-character ID keeps only its first 15.
                    m__Row("PartnerID") = Left(value, 15)

                End Set

            End Property


            Public Overridable Property PartnerName As String

                Get

                    Return "" & m__Row("PartnerName")

                End Get
                Set(value As String)

                    m__Row("PartnerName") = Left(value, 50)

                End Set

            End Property


            Public Overridable Property PartnerVendorID As String

                Get

                    Return "" & m__Row("PartnerVendorID")

                End Get
                Set(value As String)

                    m__Row("PartnerVendorID") = Left(value, 30)

                End Set

            End Property


            Public Overridable Property PartnerType As String

                Get

                    Return "" & m__Row("PartnerType")

                End Get
                Set(value As String)

                    ' Only the first character is kept, so "Vendor" is stored as "V".
                    m__Row("PartnerType") = Left(value, 1)

                End Set

            End Property


            Public Overridable Property OurIDQualifier As String

                Get

                    Return "" & m__Row("OurIDQualifier")

                End Get
                Set(value As String)

                    m__Row("OurIDQualifier") = Left(value, 2)

                End Set

            End Property


            Public Overridable Property OurID As String

                Get

                    Return "" & m__Row("OurID")

                End Get
                Set(value As String)

                    m__Row("OurID") = Left(value, 15)

                End Set

            End Property


            Public Overridable Property MailBoxInPath As String

                Get

                    Return "" & m__Row("MailBoxInPath")

                End Get
                Set(value As String)

                    ' Paths longer than 256 characters are cut, which can leave a path that no
                    ' longer points anywhere useful.
                    m__Row("MailBoxInPath") = Left(value, 256)

                End Set

            End Property


            Public Overridable Property MailBoxInFileMask As String

                Get

                    Return "" & m__Row("MailBoxInFileMask")

                End Get
                Set(value As String)

                    m__Row("MailBoxInFileMask") = Left(value, 256)

                End Set

            End Property


            Public Overridable Property MailBoxInFileExt As String

                Get

                    Return "" & m__Row("MailBoxInFileExt")

                End Get
                Set(value As String)

                    m__Row("MailBoxInFileExt") = Left(value, 50)

                End Set

            End Property


            Public Overridable Property MailBoxOutPath As String

                Get

                    Return "" & m__Row("MailBoxOutPath")

                End Get
                Set(value As String)

                    m__Row("MailBoxOutPath") = Left(value, 256)

                End Set

            End Property


            Public Overridable Property MailBoxOutFileMask As String

                Get

                    Return "" & m__Row("MailBoxOutFileMask")

                End Get
                Set(value As String)

                    m__Row("MailBoxOutFileMask") = Left(value, 256)

                End Set

            End Property


            Public Overridable Property MailBoxOutFileExt As String

                Get

                    Return "" & m__Row("MailBoxOutFileExt")

                End Get
                Set(value As String)

                    m__Row("MailBoxOutFileExt") = Left(value, 50)

                End Set

            End Property


            Public Overridable Property FTPEnabled As Boolean

                Get

                    ' The result is converted to Boolean on return, so a Nothing from
                    ' NothingIfNull reads as False.
                    Return NothingIfNull(m__Row("FTPEnabled"))

                End Get
                Set(value As Boolean)

                    m__Row("FTPEnabled") = value

                End Set

            End Property


            Public Overridable Property EDIServiceProvider As String

                Get

                    Return "" & m__Row("EDIServiceProvider")

                End Get
                Set(value As String)

                    m__Row("EDIServiceProvider") = Left(value, 32)

                End Set

            End Property


            Public Overridable Property FTPUser As String

                Get

                    Return "" & m__Row("FTPUser")

                End Get
                Set(value As String)

                    m__Row("FTPUser") = Left(value, 60)

                End Set

            End Property


            Public Overridable Property FTPPassword As String

                Get

                    Return "" & m__Row("FTPPassword")

                End Get
                Set(value As String)

                    ' Stored as given, cut to 120 characters.
                    m__Row("FTPPassword") = Left(value, 120)

                End Set

            End Property


            Public Overridable Property FTPServerIn As String

                Get

                    Return "" & m__Row("FTPServerIn")

                End Get
                Set(value As String)

                    m__Row("FTPServerIn") = Left(value, 256)

                End Set

            End Property


            Public Overridable Property FTPServerOut As String

                Get

                    Return "" & m__Row("FTPServerOut")

                End Get
                Set(value As String)

                    m__Row("FTPServerOut") = Left(value, 256)

                End Set

            End Property


            Public Overridable Property Usage As String

                Get

                    Return "" & m__Row("Usage")

                End Get
                Set(value As String)

                    ' Only the first character is kept, as with PartnerType.
                    m__Row("Usage") = Left(value, 1)

                End Set

            End Property


            Public Overridable Property ConsolidateShipments As Boolean

                Get

                    ' Same Boolean conversion as FTPEnabled; a Nothing result reads as False even
                    ' though new rows default this column to True.
                    Return NothingIfNull(m__Row("ConsolidateShipments"))

                End Get
                Set(value As Boolean)

                    m__Row("ConsolidateShipments") = value

                End Set

            End Property


            ''' <summary>
            ''' Typed Object, so the getter returns whatever NothingIfNull yields without forcing it
            ''' into a number.
            ''' </summary>
            Public Overridable Property ICN As Object

                Get

                    Return NothingIfNull(m__Row("ICN"))

                End Get
                Set(value As Object)

                    ' The value passes through NumericOrEmpty, which also receives the table and
                    ' column names, before reaching the Int32 column.
                    m__Row("ICN") = TableRow.NumericOrEmpty(value, TABLE_NAME, "ICN")

                End Set

            End Property


        End Class

End Namespace
