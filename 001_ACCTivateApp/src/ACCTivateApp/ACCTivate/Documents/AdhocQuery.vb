' Wraps one report definition row and its permission rows so they can be edited in memory, saved,
' deleted and queried for access. All constructors end in the three-argument Init, which sets the
' shared fields that every other member reads. The two-argument Init loads the permission rows
' from the database first. SetPermission changes only the in-memory permission table, and nothing
' is written until GenerateUpdateStatements builds the commands, which Update then runs. A column
' change in the table that holds the definition row is raised as PropertyChanged under that
' column's name.
Namespace ACCTivateApp.ACCTivate.Documents
    Public Class AdhocQuery
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private m_Session As Session
        Private m_Row As Tables.tbReportDefinitionDataRow
        Private m_Permissions As DataTable
        ''' <summary>
        ''' Sorted view over m_Permissions keyed on GUIDAccess, so SetPermission can locate an
        ''' access entry with Find. It must sit on the same table as m_Permissions so that rows
        ''' added there are found.
        ''' </summary>
        Private m_PermissionsByGUIDAccess As DataView
        Private m_DataRow As DataRow
        ''' <summary>
        ''' Declared WithEvents so that DataTable_ColumnChanged receives ColumnChanged from the
        ''' table that owns m_DataRow.
        ''' </summary>
        Private WithEvents m_DataTable As DataTable

        ''' <summary>
        ''' Builds a report that is not yet stored: a one-row definition table and an empty
        ''' permission table, with no database read.
        ''' </summary>
        Public Sub New(ByVal Session As Session)
            Dim Table As DataTable
            Dim Row As DataRow

            Table = Tables.tbReportDefinitionDataRow.NewTable
            Row = Table.NewRow
            ' Adding the row gives it the Added state instead of Detached, so it belongs to its
            ' table like a loaded row.
            Table.Rows.Add(Row)
            m_Row = New Tables.tbReportDefinitionDataRow(Row)

            Table = Tables.tbReportPermissionDataRow.NewTable

            Init(Session, m_Row, Table)

            ' Grants the current user "M" on the new report, so a first save writes at least that
            ' permission row.
            SetPermission(Session.User.GUIDAccess, "M")
        End Sub

        Public Sub New(ByVal Session As Session, ByVal ReportID As String)
            Init(Session, Tables.tbReportDefinitionDataRow.OpenByReportID(Session.Connections, ReportID))
        End Sub

        ''' <summary>
        ''' The permission rows are read from the database by this row's ReportID.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal Row As Tables.tbReportDefinitionDataRow)
            Init(Session, Row)
        End Sub

        ''' <summary>
        ''' The caller supplies the permission table, so no query runs; it should hold rows for this
        ''' report with the columns that SetPermission and GenerateUpdateStatements use.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal Permissions As DataTable, ByVal Row As Tables.tbReportDefinitionDataRow)
            Init(Session, Row, Permissions)
        End Sub

        Private Sub Init(ByVal Session As Session, ByVal Row As Tables.tbReportDefinitionDataRow)
            Dim Permissions As DataTable
            ' The inner join keeps only permission rows whose GUIDAccess also exists in tbAccess.
            ' The ReportID goes into the SQL text after passing through Common.PrepLIKEString.
            Permissions = Session.Connections.ReturnDataTable("SELECT rp.* FROM tbReportPermission rp INNER JOIN tbAccess a ON a.GUIDAccess = rp.GUIDAccess WHERE ReportID = '" & Common.PrepLIKEString(Row.ReportID) & "'", "Permissions", False)
            Init(Session, Row, Permissions)
        End Sub

        Private Sub Init(ByVal Session As Session, ByVal Row As Tables.tbReportDefinitionDataRow, ByVal Permissions As DataTable)
            m_Session = Session
            m_Row = Row
            m_Permissions = Permissions
            ' CurrentRows leaves deleted rows out of the view, so Find does not return a
            ' permission row that SetPermission has already deleted.
            m_PermissionsByGUIDAccess = New DataView(Permissions, "", "GUIDAccess", DataViewRowState.CurrentRows)
            m_DataRow = Row.DataRow
            m_DataTable = m_DataRow.Table
        End Sub

        ''' <summary>
        ''' Acts only when Row.InDatabase is true. A single command text deletes both the definition
        ''' and its permissions. It keys on OriginalReportID, so an unsaved rename still deletes the
        ''' stored rows. The in-memory rows are left as they are.
        ''' </summary>
        Public Sub Delete()
            Dim SqlString As String
            Dim sqlCom As SqlClient.SqlCommand

            If Row.InDatabase Then
                sqlCom = New SqlClient.SqlCommand
                SqlString = "DELETE FROM tbReportDefinition WHERE ReportID = @ReportID DELETE FROM tbReportPermission WHERE ReportID = @ReportID"
                sqlCom.CommandText = SqlString
                sqlCom.Parameters.Add("@ReportID", SqlDbType.VarChar).Value = Me.OriginalReportID
                m_Session.Connections.ExecuteADODotNetCommand(sqlCom)
            End If
        End Sub

        Public ReadOnly Property Permissions() As DataTable
            Get
                Return m_Permissions
            End Get
        End Property

        Public ReadOnly Property Session() As Session
            Get
                Return m_Session
            End Get
        End Property

        ''' <summary>
        ''' This property and the plain ones after it read and write the matching column of m_Row
        ''' directly. The ones declared without a type return Object.
        ''' </summary>
        Public Property ReportNumber As Integer
            Get
                Return m_Row.ReportNumber
            End Get
            Set(value As Integer)
                m_Row.ReportNumber = value
            End Set
        End Property

        Public Property [Module] As String
            Get
                Return m_Row.Module
            End Get
            Set(value As String)
                m_Row.Module = value
            End Set
        End Property

        Public Property SubModule As String
            Get
                Return m_Row.SubModule
            End Get
            Set(value As String)
                m_Row.SubModule = value
            End Set
        End Property

        Public Property ReportID As String
            Get
                Return m_Row.ReportID
            End Get
            Set(value As String)
                m_Row.ReportID = value
            End Set
        End Property

        Public Property PermissionGroup As String
            Get
                Return m_Row.PermissionGroup
            End Get
            Set(value As String)
                m_Row.PermissionGroup = value
            End Set
        End Property

        Public Property Permission As String
            Get
                Return m_Row.Permission
            End Get
            Set(value As String)
                m_Row.Permission = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return m_Row.Description
            End Get
            Set(value As String)
                m_Row.Description = value
            End Set
        End Property

        Public Property ReportFileName As String
            Get
                Return m_Row.ReportFileName
            End Get
            Set(value As String)
                m_Row.ReportFileName = value
            End Set
        End Property

        Public Property PaperSize()
            Get
                Return m_Row.PaperSize
            End Get
            Set(value)
                m_Row.PaperSize = value
            End Set
        End Property

        Public Property Copies()
            Get
                Return m_Row.Copies
            End Get
            Set(value)
                m_Row.Copies = value
            End Set
        End Property

        Public Property Collate As Boolean
            Get
                Return m_Row.Collate
            End Get
            Set(value As Boolean)
                m_Row.Collate = value
            End Set
        End Property

        Public Property PaperSource()
            Get
                Return m_Row.PaperSource
            End Get
            Set(value)
                m_Row.PaperSource = value
            End Set
        End Property

        Public Property Note As String
            Get
                Return m_Row.Note
            End Get
            Set(value As String)
                m_Row.Note = value
            End Set
        End Property

        Public Property Customized As Boolean
            Get
                Return m_Row.Customized
            End Get
            Set(value As Boolean)
                m_Row.Customized = value
            End Set
        End Property

        Public Property DocumentType As String
            Get
                Return m_Row.DocumentType
            End Get
            Set(value As String)
                m_Row.DocumentType = value
            End Set
        End Property

        Public Property ReportType As String
            Get
                Return m_Row.ReportType
            End Get
            Set(value As String)
                m_Row.ReportType = value
            End Set
        End Property

        Public Property ReportDefinition As String
            Get
                Return m_Row.ReportDefinition
            End Get
            Set(value As String)
                m_Row.ReportDefinition = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the /Query/Grid/ActiveFilterString node of the XML in ReportDefinition, and does
        ''' not use a column of its own.
        ''' </summary>
        Public Property ActiveFilterString As String
            Get
                Dim xp As XPathParser
                xp = New XPathParser(Me.ReportDefinition)
                Return xp.GetValue("/Query/Grid/ActiveFilterString")
            End Get
            Set(value As String)
                ' Writing parses ReportDefinition, sets the node and stores the whole document
                ' back into ReportDefinition, so the change lands on the ReportDefinition column.
                Dim xml As XPathParserXmlDocument

                xml = New XPathParserXmlDocument(Me.ReportDefinition)
                xml.SetValue("/Query/Grid/ActiveFilterString", value)
                Me.ReportDefinition = xml.ToString
            End Set
        End Property

        Public Property CreatedBy As String
            Get
                Return m_Row.CreatedBy
            End Get
            Set(value As String)
                m_Row.CreatedBy = value
            End Set
        End Property

        Public Property CreatedDate()
            Get
                Return m_Row.CreatedDate
            End Get
            Set(value)
                m_Row.CreatedDate = value
            End Set
        End Property

        Public Property UpdatedBy As String
            Get
                Return m_Row.UpdatedBy
            End Get
            Set(value As String)
                m_Row.UpdatedBy = value
            End Set
        End Property

        Public Property UpdatedDate()
            Get
                Return m_Row.UpdatedDate
            End Get
            Set(value)
                m_Row.UpdatedDate = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the ReportID that is stored in the database. Example: a loaded row "R1" renamed
        ''' to "R2" and not yet saved is Modified, so this returns "R1". A new (Added) or Unchanged
        ''' row has no differing original, so the current value is returned.
        ''' </summary>
        Private ReadOnly Property OriginalReportID() As String
            Get
                If m_Row.DataRow.RowState = DataRowState.Modified Then
                    Return CStr(m_Row.DataRow("ReportID", DataRowVersion.Original))
                Else
                    Return m_Row.ReportID
                End If
            End Get
        End Property

        ''' <summary>
        ''' Adds the commands to Statements in a fixed order: the definition update, then a delete
        ''' of every stored permission under the original ReportID, then one insert per kept
        ''' permission under the current ReportID. Because the deletes come before the inserts, a
        ''' rename moves the permissions, and entries removed in memory disappear from the database.
        ''' </summary>
        Public Sub GenerateUpdateStatements(ByVal Statements As List(Of SqlClient.SqlCommand))
            Dim OriginalReportID As String
            Dim Permissions As DataView
            Dim SqlString As String
            Dim RowView As DataRowView
            Dim PermissionCommand As SqlClient.SqlCommand

            OriginalReportID = Me.OriginalReportID

            ' Only current rows whose Option is not 'N' are written, so no "N" entry is ever
            ' inserted.
            Permissions = New DataView(m_Permissions, "Option <> 'N'", "GUIDAccess", DataViewRowState.CurrentRows)

            Statements.Add(m_Row.GenerateUpdateStatement(False))

            SqlString = "DELETE FROM tbReportPermission WHERE ReportID = @ReportID"
            PermissionCommand = New SqlClient.SqlCommand(SqlString)
            PermissionCommand.Parameters.Add("@ReportID", SqlDbType.VarChar).Value = OriginalReportID
            Statements.Add(PermissionCommand)

            For Each RowView In Permissions
                ' Copies the current ReportID into each permission row, so the in-memory rows
                ' follow a rename and the insert uses the new key.
                RowView("ReportID") = ReportID
                SqlString = "INSERT INTO tbReportPermission (GUIDReportPermission, ReportID, GUIDAccess, [Option]) VALUES (@GUIDReportPermission, @ReportID, @GUIDAccess, @Option) "
                PermissionCommand = New SqlClient.SqlCommand(SqlString)
                ' The GUIDs are sent as text in the "B" (braced) format through VarChar
                ' parameters.
                PermissionCommand.Parameters.Add("@GUIDReportPermission", SqlDbType.VarChar).Value = DirectCast(RowView("GUIDReportPermission"), Guid).ToString("B")
                PermissionCommand.Parameters.Add("@ReportID", SqlDbType.VarChar).Value = CStr(RowView("ReportID"))
                PermissionCommand.Parameters.Add("@GUIDAccess", SqlDbType.VarChar).Value = DirectCast(RowView("GUIDAccess"), Guid).ToString("B")
                PermissionCommand.Parameters.Add("@Option", SqlDbType.VarChar).Value = CStr(RowView("Option"))
                Statements.Add(PermissionCommand)
            Next

            ' Runs when the statements are built, not after they execute. Deleted permission rows
            ' are removed from the table, and the others become Unchanged.
            m_Permissions.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Builds the full command list and hands it to the session's connections in a single
        ''' ExecuteADODotNetCommands call.
        ''' </summary>
        Public Sub Update()
            Dim Statements As List(Of SqlClient.SqlCommand)
            Statements = New List(Of SqlClient.SqlCommand)
            Me.GenerateUpdateStatements(Statements)
            Me.Session.Connections.ExecuteADODotNetCommands(Statements, True)
        End Sub

        ''' <summary>
        ''' Uses the changed column's name as the property name. It fires for a change to any column
        ''' of any row in m_DataTable.
        ''' </summary>
        Private Sub DataTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_DataTable.ColumnChanged
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(e.Column.ColumnName))
        End Sub

        Public ReadOnly Property Row() As Tables.tbReportDefinitionDataRow
            Get
                Return m_Row
            End Get
        End Property

        ''' <summary>
        ''' Setting "N" (in any case) removes the access entry: an existing row is deleted, and if
        ''' none exists nothing happens. Any other value updates the existing row's Option or adds a
        ''' new row. Example: for a GUIDAccess with no row, "V" adds a row and "n" adds nothing. For
        ''' an existing row, "n" deletes it.
        ''' </summary>
        Public Sub SetPermission(ByVal GUIDAccess As Guid, ByVal Value As String)
            Dim FoundIndex As Integer
            Dim NewRow As DataRow
            ' Find returns -1 when no current row has this GUIDAccess.
            FoundIndex = m_PermissionsByGUIDAccess.Find(GUIDAccess)

            If FoundIndex >= 0 Then
                If UCase(Value) = "N" Then
                    m_PermissionsByGUIDAccess(FoundIndex).Delete()
                Else
                    ' The value is stored exactly as given; UCase is used only for the "N" check.
                    m_PermissionsByGUIDAccess(FoundIndex)("Option") = Value
                End If
            ElseIf UCase(Value) <> "N" Then
                ' The new row gets a fresh GUIDReportPermission but no ReportID;
                ' GenerateUpdateStatements fills in the ReportID when it saves.
                NewRow = m_Permissions.NewRow
                NewRow("GUIDReportPermission") = Guid.NewGuid
                NewRow("GUIDAccess") = GUIDAccess
                NewRow("Option") = Value
                m_Permissions.Rows.Add(NewRow)
            End If
        End Sub

        ''' <summary>
        ''' Returns the stored AccessPermission of the logon for this report, or "M" for a report
        ''' not yet in the database. It reads the database, not m_Permissions, so SetPermission
        ''' changes count only after they have been saved.
        ''' </summary>
        Public Function GetPermission(ByVal LogonID As String) As String
            Dim GetPermissionCommand As SqlClient.SqlCommand
            Dim ReturnValue As String

            If Not Row.InDatabase Then
                Return "M"
            End If

            ' Runs on the session's connection and transaction, so it sees work already done in
            ' that transaction. The lookup uses the stored ReportID, not an unsaved edit of it.
            GetPermissionCommand = New SqlClient.SqlCommand("SELECT [AccessPermission] FROM ReportAccessPermission WHERE ReportID = @ReportID AND LogonID = @LogonID", m_Session.Connections.ConnectionADODotNet, m_Session.Connections.TransactionADODotNet)
            GetPermissionCommand.Parameters.Add("@ReportID", SqlDbType.VarChar).Value = Me.OriginalReportID
            GetPermissionCommand.Parameters.Add("@LogonID", SqlDbType.VarChar).Value = LogonID

            ' When the view has no row for this report and logon, the null result becomes "N".
            ReturnValue = Common.DefaultIfNull(m_Session.Connections.ReturnValue(GetPermissionCommand, Nothing), "N")

            Return ReturnValue

        End Function

    End Class
End Namespace
