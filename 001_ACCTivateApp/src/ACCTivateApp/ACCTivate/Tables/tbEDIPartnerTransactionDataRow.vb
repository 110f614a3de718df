' Wraps one row of tbEDIPartnerTransaction, which points to a partner through its GUIDPartner
' column, in typed properties and builds the SQL to read or save it. A row comes from NewTable's
' in-memory schema, an empty schema read from the database, or an existing DataRow, and all
' properties read and write the shared m__Row field. A row can be looked up by its own
' GUIDPartnerTransaction key or by the pair of GUIDPartner and TransactionID. Each lookup builds a
' SELECT, runs it through Connections and wraps the result. Updates key on GUIDPartnerTransaction
' whichever way the row was found.
Imports System.Collections.ObjectModel
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.Tables.SQLBuilder
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables

        Partial Public Class tbEDIPartnerTransactionDataRow
            Inherits TableRow

            ' note: this is declared inside this Partial Class so that can be easily copied/pasted whenever necessary
            Public Const SmallColumns As String = "[GUIDPartnerTransaction], [GUIDPartner], [TransactionID], [MailBoxPath], [MailBoxFileMask], [MailBoxFileExt], " & _
                "[UsageIndicator], [Enabled], [MenuName], [OurAppCode], [PartnerAppCode], [MenuOrder]"

            ''' <summary>
            ''' Used as the DataTable name and as the target of generated updates; the SELECT texts
            ''' below spell the name out separately.
            ''' </summary>
            Private Const TABLE_NAME As String = "tbEDIPartnerTransaction"

            ' Static
            Public Shared Function NewTable() As DataTable

                ' Builds the schema offline; the columns match SmallColumns in name and order.
                NewTable = New DataTable(TABLE_NAME)

                NewTable.Columns.Add("GUIDPartnerTransaction", GetType(Guid))
                NewTable.Columns("GUIDPartnerTransaction").DefaultValue = Guid.Empty
                ' Both keys default to Guid.Empty, so a new row is tied to no partner until
                ' GUIDPartner is set.
                NewTable.Columns.Add("GUIDPartner", GetType(Guid))
                NewTable.Columns("GUIDPartner").DefaultValue = Guid.Empty
                NewTable.Columns.Add("TransactionID", GetType(String))
                NewTable.Columns("TransactionID").DefaultValue = ""
                ' The three mailbox columns and MenuOrder have no default and start as DBNull.
                NewTable.Columns.Add("MailBoxPath", GetType(String))
                NewTable.Columns.Add("MailBoxFileMask", GetType(String))
                NewTable.Columns.Add("MailBoxFileExt", GetType(String))
                NewTable.Columns.Add("UsageIndicator", GetType(String))
                NewTable.Columns("UsageIndicator").DefaultValue = ""
                NewTable.Columns.Add("Enabled", GetType(Boolean))
                ' New transactions start disabled.
                NewTable.Columns("Enabled").DefaultValue = False
                NewTable.Columns.Add("MenuName", GetType(String))
                NewTable.Columns("MenuName").DefaultValue = ""
                NewTable.Columns.Add("OurAppCode", GetType(String))
                NewTable.Columns("OurAppCode").DefaultValue = ""
                NewTable.Columns.Add("PartnerAppCode", GetType(String))
                NewTable.Columns("PartnerAppCode").DefaultValue = ""
                NewTable.Columns.Add("MenuOrder", GetType(Int32))

                Return NewTable

            End Function

            ' Static
            Public Shared Function NewTable(Session As Session) As DataTable

                ' The condition 1 = 0 is never true, so only the server's column schema comes
                ' back, with no rows.
                Return Session.Connections.ReturnDataTable("SELECT * FROM [tbEDIPartnerTransaction] WHERE 1 = 0", TABLE_NAME,False)

            End Function

            ' for when creating a new row
            Public Sub New()
                ' Adding the row to a private table gives it RowState Added instead of Detached.
                Dim wtb As DataTable = NewTable()
                m__Row = wtb.NewRow
                wtb.Rows.Add(m__Row)
            End Sub

            ' for when creating a new row and adding it to the table
            Public Sub New(Table As DataTable)
                m__Row = Table.NewRow
                Table.Rows.Add(m__Row)
            End Sub

            ' for when you already have a row (ie; created from a collection or query)
            Public Sub New(Row As DataRow)

                ' set the row
                m__Row = Row

            End Sub

            Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlCommand

                ' Keys the update on GUIDPartnerTransaction, not on the GUIDPartner and
                ' TransactionID pair used by the second lookup.
                Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDPartnerTransaction]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPartnerTransaction")), AcceptChanges)

            End Function

            Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlCommand

                Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDPartnerTransaction]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPartnerTransaction")), AcceptChanges)

            End Function

            Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional AcceptChanges As Boolean = False)

                ' Commands are appended to the caller's list in table row order; rows that yield
                ' Nothing add no entry.
                For Each tRow As DataRow In Table.Rows

                    Dim wtr As SqlCommand = GenerateUpdateStatementForRow(tRow, AcceptChanges)
                    If Not (wtr Is Nothing) Then Statements.Add(wtr)

                Next

            End Sub

            Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbEDIPartnerTransactionDataRow)
                ' Wrappers share the table's DataRows, so edits through them change the table; an
                ' empty table gives an empty collection.
                Dim tColl As New ObservableCollection(Of tbEDIPartnerTransactionDataRow)
                For Each tRow As DataRow In Table.Rows
                    tColl.Add(New tbEDIPartnerTransactionDataRow(tRow))
                Next
                Return tColl
            End Function

            Public Shared Function FromDataRow(Row As DataRow) As tbEDIPartnerTransactionDataRow
                ' Nothing in gives Nothing out, so both Open methods return Nothing when their
                ' lookup yields no row.
                If Row Is Nothing Then
                    Return Nothing
                Else
                    Return New tbEDIPartnerTransactionDataRow(Row)
                End If
            End Function

            Public Sub New(Connections As Connections, GUIDPartnerTransaction As String)

                ' Only the key is set on a fresh in-memory row; no database read happens, so
                ' GUIDPartner stays Guid.Empty until assigned.
                Me.New()

                ' map in the primary key
                Me.GUIDPartnerTransaction = GUIDPartnerTransaction

            End Sub

            ' Static
            Public Shared Function OpenByGUIDPartnerTransaction(Connections As Connections, GUIDPartnerTransaction As String) As tbEDIPartnerTransactionDataRow

                Return FromDataRow(OpenDataRowByGUIDPartnerTransaction(Connections, "*", GUIDPartnerTransaction))

            End Function

            Public Shared Function OpenDataRowByGUIDPartnerTransaction(Connections As Connections, Columns As String, GUIDPartnerTransaction As String) As DataRow

                Return Connections.ReturnDataRow(GetOpenByGUIDPartnerTransactionQuery(Connections, Columns, GUIDPartnerTransaction), TABLE_NAME)

            End Function

            ' Static
            Public Shared Function OpenDataTableByGUIDPartnerTransaction(Connections As Connections, Columns As String, GUIDPartnerTransaction As String) As DataTable

                Return Connections.ReturnDataTable(GetOpenByGUIDPartnerTransactionQuery(Connections, Columns, GUIDPartnerTransaction),TABLE_NAME, False)

            End Function

            ' Static
            Public Shared Function GetOpenByGUIDPartnerTransactionQuery(Connections As Connections, Columns As String, GUIDPartnerTransaction As String) As String

                ' Columns is inserted as written; the text from SQLIsEqualTo follows the bracketed
                ' key column directly.
                Return "Select " & Columns & " From [tbEDIPartnerTransaction] Where [GUIDPartnerTransaction]" & SQLIsEqualTo(GUIDPartnerTransaction) & ""

            End Function

            ' Static
            Public Shared Function OpenByGUIDPartnerTransactionID(Connections As Connections, GUIDPartner As String, TransactionID As String) As tbEDIPartnerTransactionDataRow

                ' Finds the transaction by its partner and TransactionID instead of by its own
                ' key, selecting all columns.
                Return FromDataRow(OpenDataRowByGUIDPartnerTransactionID(Connections, "*", GUIDPartner, TransactionID))

            End Function

            Public Shared Function OpenDataRowByGUIDPartnerTransactionID(Connections As Connections, Columns As String, GUIDPartner As String, TransactionID As String) As DataRow

                Return Connections.ReturnDataRow(GetOpenByGUIDPartnerTransactionIDQuery(Connections, Columns, GUIDPartner, TransactionID), TABLE_NAME)

            End Function

            ' Static
            Public Shared Function OpenDataTableByGUIDPartnerTransactionID(Connections As Connections, Columns As String, GUIDPartner As String, TransactionID As String) As DataTable

                ' Returns the whole result of the partner and TransactionID query, where
                ' OpenDataRowByGUIDPartnerTransactionID yields a single row.
                Return Connections.ReturnDataTable(GetOpenByGUIDPartnerTransactionIDQuery(Connections, Columns, GUIDPartner, TransactionID),TABLE_NAME, False)

            End Function

            ' Static
            Public Shared Function GetOpenByGUIDPartnerTransactionIDQuery(Connections As Connections, Columns As String, GUIDPartner As String, TransactionID As String) As String

                ' The two conditions are joined with And; the TransactionID passed here is not cut
                ' to 3 characters the way the property setter cuts it.
                Return "Select " & Columns & " From [tbEDIPartnerTransaction] Where [GUIDPartner]" & SQLIsEqualTo(GUIDPartner) & " And [TransactionID]" & SQLIsEqualTo(TransactionID) & ""

            End Function

            Public Overridable Property GUIDPartnerTransaction As String

                Get

                    ' The Guid column is turned into text by ToAdodbGuid; prefixing "" makes a
                    ' Nothing or DBNull result read as an empty string.
                    Return "" & ToAdodbGuid(m__Row("GUIDPartnerTransaction"))

                End Get
                Set(value As String)

                    m__Row("GUIDPartnerTransaction") = ToAdoDotNetGuid(value)

                End Set

            End Property


            Public Overridable Property GUIDPartner As String

                Get

                    Return "" & ToAdodbGuid(m__Row("GUIDPartner"))

                End Get
                Set(value As String)

                    ' Converted by ToAdoDotNetGuid before storing, since the column type is Guid.
                    m__Row("GUIDPartner") = ToAdoDotNetGuid(value)

                End Set

            End Property


            Public Overridable Property TransactionID As String

                Get

                    Return "" & m__Row("TransactionID")

                End Get
                Set(value As String)

                    ' Only 3 characters are kept, so "8560" is stored as "856".
                    m__Row("TransactionID") = Left(value, 3)

                End Set

            End Property


            Public Overridable Property MailBoxPath As String

                Get

                    Return "" & m__Row("MailBoxPath")

                End Get
                Set(value As String)

                    ' Paths are cut to 256 characters, like the partner mailbox paths.
                    m__Row("MailBoxPath") = Left(value, 256)

                End Set

            End Property


            Public Overridable Property MailBoxFileMask As String

                Get

                    Return "" & m__Row("MailBoxFileMask")

                End Get
                Set(value As String)

                    m__Row("MailBoxFileMask") = Left(value, 256)

                End Set

            End Property


            Public Overridable Property MailBoxFileExt As String

                Get

                    Return "" & m__Row("MailBoxFileExt")

                End Get
                Set(value As String)

                    m__Row("MailBoxFileExt") = Left(value, 50)

                End Set

            End Property


            Public Overridable Property UsageIndicator As String

                Get

                    Return "" & m__Row("UsageIndicator")

                End Get
                Set(value As String)

                    ' Only the first character is kept.
                    m__Row("UsageIndicator") = Left(value, 1)

                End Set

            End Property


            Public Overridable Property Enabled As Boolean

                Get

                    ' Converted to Boolean on return, so a Nothing from NothingIfNull reads as
                    ' False, the same as the column default.
                    Return NothingIfNull(m__Row("Enabled"))

                End Get
                Set(value As Boolean)

                    m__Row("Enabled") = value

                End Set

            End Property


            Public Overridable Property MenuName As String

                Get

                    Return "" & m__Row("MenuName")

                End Get
                Set(value As String)

                    m__Row("MenuName") = Left(value, 50)

                End Set

            End Property


            Public Overridable Property OurAppCode As String

                Get

                    Return "" & m__Row("OurAppCode")

                End Get
                Set(value As String)

                    ' Cut to 15 characters, the same width as PartnerAppCode.
                    m__Row("OurAppCode") = Left(value, 15)

                End Set

            End Property


            Public Overridable Property PartnerAppCode As String

                Get

                    Return "" & m__Row("PartnerAppCode")

                End Get
                Set(value As String)

                    m__Row("PartnerAppCode") = Left(value, 15)

                End Set

            End Property


            Public Overridable Property MenuOrder As Object

                Get

                    ' Typed Object, so the getter returns whatever NothingIfNull yields without
                    ' forcing it into a number.
                    Return NothingIfNull(m__Row("MenuOrder"))

                End Get
                Set(value As Object)

                    ' The value passes through NumericOrEmpty, which also receives the table and
                    ' column names, before reaching the Int32 column.
                    m__Row("MenuOrder") = TableRow.NumericOrEmpty(value, TABLE_NAME, "MenuOrder")

                End Set

            End Property


        End Class

End Namespace
