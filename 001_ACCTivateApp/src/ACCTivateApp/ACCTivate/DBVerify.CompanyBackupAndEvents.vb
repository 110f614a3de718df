' Lets the DBVerify class back up and restore the company SQL Server database, check for and
' create the Acctivate database, expand custom-field tokens inside view SQL, find enabled triggers
' the application did not create, and hide passwords in connection strings. Backup and restore
' resolve a relative file name against the standard backup directory and call the SMO-based
' helpers. They turn known SMO failures into readable messages, log the full exception chain, and
' report the outcome through the StatusLog event while returning True or False. COM clients
' register with Add, keep the returned cookie for Remove, and receive each message OnStatusLog
' forwards. ObservableBindingList adapts an ObservableCollection so list-binding code receives
' ListChanged events.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.SqlServer.Management.SqlParser
Imports System.Text
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace ACCTivateApp.ACCTivate
    Partial Public Class DBVerify
        Implements IDBVerify, IDBVerifyEventHookup

        ''' <summary>
        ''' Shape of a status notification: the message kind, the object kind and name, the text,
        ''' and a percentage, which this file always passes as 0.
        ''' </summary>
        Public Delegate Sub StatusLogEventHandler(MsgType As DBVStatusTypes, DBObject As DBVObjectTypes, ObjectName As String, Message As String, Percentage As Integer)

#Region "IDBVerifyHookup"

        ''' <summary>
        ''' Each registration is stored under the next value of m_comCookie, so cookies keep
        ''' increasing within one instance. The caller must keep the returned cookie to pass to
        ''' Remove.
        ''' </summary>
        Public Function Add(ByVal ComObject As ACCTivateAppInterfaces.IDBVerifyEvents) As Integer Implements ACCTivateAppInterfaces.IDBVerifyEventHookup.Add
            m_comCookie += 1
            m_comObjects.Add(m_comCookie, ComObject)
            Return m_comCookie
        End Function

        ''' <summary>
        ''' Takes a cookie that Add returned; the subscriber stored under it stops receiving
        ''' OnStatusLog messages.
        ''' </summary>
        Public Sub Remove(Cookie As Integer) Implements ACCTivateAppInterfaces.IDBVerifyEventHookup.Remove
            m_comObjects.Remove(Cookie)
        End Sub

        ''' <summary>
        ''' Calls StatusLog on every registered subscriber in turn with the same arguments. An
        ''' exception thrown by one subscriber leaves the loop, so later subscribers miss that
        ''' message.
        ''' </summary>
        Private Sub OnStatusLog(ByVal MsgType As DBVStatusTypes, ByVal DBObject As DBVObjectTypes, ByVal ObjectName As String, ByVal Message As String, ByVal Percentage As Integer)
            For Each Entry As IDBVerifyEvents In m_comObjects.Values
                Entry.StatusLog(MsgType, DBObject, ObjectName, Message, Percentage)
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Replaces each {{CustomFields_TableID,TableName,Alias}} token with the tbCustomField
        ''' names for that TableID and TableName, in Sequence order, each written as
        ''' ",Alias._FieldName". Example: "SELECT c.ID{{CustomFields_1,tbCompanyContact,c}} FROM
        ''' tbCompanyContact c" with fields FunctionCode and Region becomes "SELECT
        ''' c.ID,c._FunctionCode,c._Region FROM tbCompanyContact c". With no fields the token simply
        ''' disappears, and because each field carries its own leading comma, the token must follow
        ''' a column without a comma.
        ''' </summary>
        Private Function ExpandViewSQL(DBConnect As String, ViewName As String, ViewSQL As String) As String
            ' Each pass removes one token. The substitution keeps the text before "{{" (iViewToken
            ' - 16 characters, since iViewToken ends up 15 past the token start) and resumes two
            ' characters past "}}", so the loop ends once no token remains; one connection is
            ' opened per token.
            While True
                Dim iViewToken As Integer = InStr(ViewSQL, "{{CustomFields_")
                If iViewToken = 0 Then ' The Custom Field view token was not found in the View SQL statement.
                    Exit While
                End If
                ' 15 is the length of "{{CustomFields_", so the position now points at the first
                ' character of the token's arguments (InStr positions start at 1).
                iViewToken += 15

                ' The search for "}}" starts after the opening text, so closing braces earlier in
                ' the statement are not matched.
                Dim iViewTokenEnd As Integer = InStr(iViewToken, ViewSQL, "}}")
                Dim sViewToken As String = Mid(ViewSQL, iViewToken, iViewTokenEnd - iViewToken) ' Isolate just the token (e.g. "1,tbCompanyContact,tbCompanyContact")
                ' With a count of 3, any commas after the second one stay inside the third part,
                ' the alias.
                Dim ssViewToken As String() = sViewToken.Split({","c}, 3)
                Dim CustomFields As String = "" ' Initialize a string holder for the expanded custom field list.

                ' Fetch all custom field names for the table.
                Using cn As SqlConnection = New SqlConnection(DBConnect)
                    cn.Open()
                    Dim cmd As SqlCommand = New SqlCommand("SELECT FieldName FROM tbCustomField WHERE TableID=@TableID AND TableName=@TableName ORDER BY Sequence", cn)
                    ' The first token part is the TableID and the second the TableName; both are
                    ' sent as parameters rather than pasted into the query text.
                    cmd.Parameters.Add("@TableID", SqlDbType.VarChar, 40).Value = ssViewToken(0)
                    cmd.Parameters.Add("@TableName", SqlDbType.VarChar, 40).Value = ssViewToken(1)
                    Using rsCF As SqlDataReader = cmd.ExecuteReader()

                        ' Process each field name.
                        While rsCF.Read()
                            ' Expand the custom field definition to include the aliased table name (e.g. ",tbCompanyContact._FunctionCode").
                            CustomFields &= "," & ssViewToken(2) & "._" & rsCF.GetString(0)
                        End While
                    End Using
                End Using

                ' Substitute the expanded custom fields in place of the custom field token.
                ViewSQL = Left(ViewSQL, iViewToken - 16) & CustomFields & Mid(ViewSQL, iViewTokenEnd + 2)
            End While
            Return ViewSQL
        End Function


        ''' <summary>
        ''' Header values for one backup set: its description, start date, database name, and
        ''' Position within the backup file.
        ''' </summary>
        Private Structure BackupHeader
            Implements IBackupHeader
            Public Property BackupDescription As String Implements IBackupHeader.BackupDescription
            Public Property BackupStartDate As Date Implements IBackupHeader.BackupStartDate
            Public Property DatabaseName As String Implements IBackupHeader.DatabaseName
            Public Property Position As Integer Implements IBackupHeader.Position
        End Structure

        ''' <summary>
        ''' A path starting with "\\" is used as given; anything else is resolved against a freshly
        ''' read standard backup directory and then split into directory and file name for
        ''' BackupSQLDatabase. On success it reports the file name and returns True. On any failure
        ''' it logs every chained exception message, reports an error and returns False instead of
        ''' throwing.
        ''' </summary>
        Public Function BackupCompany(ByVal BackupFile As String, _
                               ByVal BackupDescription As String, ByVal OverwriteExistingSets As Boolean) As Boolean Implements ACCTivateAppInterfaces.IDBVerify.BackupCompany
            If Not BackupFile.StartsWith("\\") Then BackupFile = GetCompleteBackupPath(BackupFile, False)
            Dim sBackupDir As String = Path.GetDirectoryName(BackupFile)
            BackupFile = Path.GetFileName(BackupFile)
            Dim sError As String = Nothing
            Try
                BackupSQLDatabase(sBackupDir, BackupFile, BackupDescription, OverwriteExistingSets, -1)
            Catch ex As Microsoft.SqlServer.Management.Smo.FailedOperationException
                sError = GetAllExceptionMessages(ex, " --> ")
                ErrorLog.MsgLog(m_ApplicationConfig, sError, Nothing, "")
                If Not ex.InnerException Is Nothing AndAlso TypeOf ex.InnerException Is Microsoft.SqlServer.Management.Smo.SmoException Then
                    Dim ssex As Microsoft.SqlServer.Management.Smo.SmoException = DirectCast(ex.InnerException, Microsoft.SqlServer.Management.Smo.SmoException)
                    If ssex.Message.Contains(" 112(") Then
                        sError = "Backup failed.  Check for available disk space at " & sBackupDir & " on the database server."
                    ElseIf ssex.Message.Contains(" 3(") Then
                        sError = "Backup failed.  The backup directory was not found on the server."
                    ElseIf ssex.Message.Contains("5(Access is denied.") Then
                        sError = "Backup failed.  Sql Server process must have permissions to access the backup directory." & vbCrLf & vbCrLf & ssex.Message
                    End If
                End If
            Catch ex As Exception
                sError = GetAllExceptionMessages(ex, " --> ")
                ErrorLog.MsgLog(m_ApplicationConfig, sError, Nothing, "")
            End Try
            ' sError stays Nothing only when no exception was caught, so it doubles as the success
            ' flag.
            If sError Is Nothing Then
                RaiseEvent StatusLog(DBVStatusTypes.DBVStatus_Progress, DBVObjectTypes.DBVObject_Company, "", "Backup completed. The backup can be found on the database server as """ & BackupFile & """", 0)
                Return True
            Else
                ' The event carries only the final text; the full exception chain has already gone
                ' to ErrorLog.
                RaiseEvent StatusLog(DBVStatusTypes.DBVStatus_Error, DBVObjectTypes.DBVObject_Company, "", sError, 0)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Resolves BackupFile as BackupCompany does but keeps it whole, passing the full path and
        ''' SelectedSet straight to RestoreSQLDatabase. It returns True or False and reports through
        ''' StatusLog rather than throwing.
        ''' </summary>
        Public Function RestoreCompany(ByVal BackupFile As String, ByVal SelectedSet As Integer) As Boolean Implements ACCTivateAppInterfaces.IDBVerify.RestoreCompany
            Dim sError As String = Nothing
            If Not BackupFile.StartsWith("\\") Then BackupFile = GetCompleteBackupPath(BackupFile, False)
            Try
                RestoreSQLDatabase(BackupFile, "", SelectedSet)
            Catch ex As Microsoft.SqlServer.Management.Smo.FailedOperationException
                sError = GetAllExceptionMessages(ex, " --> ")
                ErrorLog.MsgLog(m_ApplicationConfig, sError, Nothing, "")
                If Not ex.InnerException Is Nothing AndAlso TypeOf ex.InnerException Is Microsoft.SqlServer.Management.Smo.SmoException Then
                    Dim ssex As Microsoft.SqlServer.Management.Smo.SmoException = DirectCast(ex.InnerException, Microsoft.SqlServer.Management.Smo.SmoException)
                    ' Only the database-in-use case gets a custom message, asking users to log out
                    ' and close the shipping programs; other SMO messages are reported as the full
                    ' exception chain.
                    If ssex.Message.Contains("Exclusive access could not be obtained because the database is in use") Then
                        sError = "The Acctivate company database is in use.  Please make sure that all users are logged out of the company and that the UPS WorldShip / FedEx Ship Manager is closed."
                    End If
                End If
            Catch ex As Exception
                sError = GetAllExceptionMessages(ex, " --> ")
                ErrorLog.MsgLog(m_ApplicationConfig, sError, Nothing, "")
            End Try
            If sError Is Nothing Then
                RaiseEvent StatusLog(DBVStatusTypes.DBVStatus_Progress, DBVObjectTypes.DBVObject_Company, "", "Restore completed.", 0)
                Return True
            Else
                RaiseEvent StatusLog(DBVStatusTypes.DBVStatus_Error, DBVObjectTypes.DBVObject_Company, "", sError, 0)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Returns the Position of the last header that ReadBackupHeader places in the array, or 0
        ''' when the file yields no headers.
        ''' </summary>
        Public Function GetMaxPosition(ByVal BackupFile As String) As Integer Implements ACCTivateAppInterfaces.IDBVerify.GetMaxPosition
            Dim BackupHeaders() As IBackupHeader = {}
            ReadBackupHeader(BackupFile, BackupHeaders)
            If BackupHeaders.Length > 0 Then
                Return BackupHeaders(BackupHeaders.Length - 1).Position
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' A leading "\" keeps BasePath's first two characters (its drive), a path whose second
        ''' character is ":" is taken as already absolute, and anything else is joined with
        ''' Path.Combine. Example with base "D:\Backups": "\Data\a.bkf" gives "D:\Data\a.bkf",
        ''' "E:\a.bkf" stays "E:\a.bkf", and "a.bkf" gives "D:\Backups\a.bkf".
        ''' </summary>
        Private Function GetAbsolutePath(ByVal BasePath As String, ByVal RelativePath As String) As String
            If Left(RelativePath, 1) = "\" Then
                Return Left(BasePath, 2) & RelativePath
            ElseIf Mid(RelativePath, 2, 1) = ":" Then
                Return RelativePath
            End If
            Return Path.Combine(BasePath, RelativePath)
        End Function

        Public Function GetCompleteBackupPath(ByVal BackupFilename As String, ByVal UseCachedStandardBackupDir As Boolean) As String Implements ACCTivateAppInterfaces.IDBVerify.GetCompleteBackupPath
            ' An empty name becomes the company database name plus ".bkf".
            If BackupFilename = "" Then BackupFilename = m_CII.ACCTivateDatabaseName & ".bkf"
            ' A Static local in an instance method keeps its value per DBVerify instance across
            ' calls. It is re-read whenever the caller passes False or nothing is cached yet.
            Static StandardBackupDir As String
            If Not UseCachedStandardBackupDir OrElse StandardBackupDir.IsEmpty() Then StandardBackupDir = GetStandardBackupDir()
            Return GetAbsolutePath(StandardBackupDir, BackupFilename)
        End Function

        ''' <summary>
        ''' Makes sure an "Acctivate" datasource, a supported SQL Server and the Acctivate database
        ''' exist, then verifies the schema and applies any changes. It returns True whenever it
        ''' finishes and signals problems by throwing. DatabaseWasUpdated is only ever set to True
        ''' here, so callers must initialise it to False.
        ''' </summary>
        Public Function CheckACCTDB(ByRef DatabaseWasUpdated As Boolean) As Boolean Implements ACCTivateAppInterfaces.IDBVerify.CheckACCTDB
            If Not m_ApplicationConfig.DatasourceExists("Acctivate") Then
                ' a datasource entry wasn't found in acct.ini, look for an MSDE/SQL2005 dataserver to copy from.
                Dim dsLastResort As Datasource = Nothing
                ' The "MSDE" entry is preferred; otherwise the first datasource, in the list's
                ' enumeration order, whose product is MSSQLServer (compared case-insensitively)
                ' becomes the template.
                If m_ApplicationConfig.DatasourceExists("MSDE") Then
                    dsLastResort = m_ApplicationConfig.GetDatasource("MSDE")
                Else
                    For Each dsCandidate As Datasource In m_ApplicationConfig.DatasourceList.Values
                        If dsCandidate.DatabaseProduct.Equals("MSSQLServer", StringComparison.InvariantCultureIgnoreCase) Then
                            dsLastResort = dsCandidate
                            Exit For
                        End If
                    Next
                End If
                If dsLastResort Is Nothing Then
                    Throw New ACCTivateException("Acctivate server definition not found in ACCT.ini, and no MSSQLServer definition found to use as a template.")
                End If

                ' acct.ini has been altered, so we should reinitialize.  
                m_ApplicationConfig.CopyDatasource("Acctivate", dsLastResort)
                ' Reloading makes the copied entry visible to the GetDatasource call below.
                m_ApplicationConfig.Reload()
            End If
            Dim dsACCT As Datasource = m_ApplicationConfig.GetDatasource("Acctivate")

            Dim ssServer As Microsoft.SqlServer.Management.Smo.Server = GetSmoServer("Acctivate")
            Dim iVersion As Integer
            ' Any failure while reading the version is rethrown with every nested message
            ' flattened into one string.
            Try
                iVersion = ssServer.VersionMajor
            Catch ex As Exception
                Throw New Exception(GetAllExceptionMessages(ex, " --> "))
            End Try
            ' A major version of 8 or lower is rejected with the upgrade message and the given
            ' error number.
            If iVersion <= 8 Then Throw New ACCTivateException("Acctivate requires SQL Server 2005 or later, but the version of SQL Server currently installed is:" _
                & vbCrLf & vbCrLf & ssServer.VersionString.Replace(vbLf, vbCrLf) _
                & vbCrLf & "You must upgrade to SQL Server 2005 or later before you can run this version of Acctivate." _
                & vbCrLf & vbCrLf & "Please contact Acctivate technical support for more information.", -2147217408)
            ' The database name is the datasource's DatabasePrefix followed by "Acctivate", so a
            ' prefix of "Test_" gives "Test_Acctivate".
            If Not ssServer.Databases.Contains(dsACCT.DatabasePrefix & "Acctivate") Then
                Try
                    CreateSQLDatabase("Acctivate", dsACCT.DatabasePrefix & "Acctivate", "", "")
                Catch ex As Exception
                    Throw New ACCTivateException(GetAllExceptionMessages(ex, " --> "), ex)
                End Try
            End If

            Dim FieldChanges As String = ""
            Dim FieldComments As String = ""
            ' Verify fills FieldChanges and FieldComments and returns a count. Only a positive
            ' count triggers Update with the collected changes, and FieldComments is not used
            ' further here.
            If Verify(FieldChanges, FieldComments) > 0 Then
                Update(FieldChanges, False)
                DatabaseWasUpdated = True
            End If
            Return True
        End Function

#Region "Database Update"


        Private Structure ScriptDefinition
            Dim ID As String
            Dim SQL As String
            Dim Transaction As Boolean
        End Structure


#End Region

#Region "Database Conversion"
        ''' <summary>
        ''' Returns True when TableName is a merge article of a type-2 subscription on this server
        ''' for the company database. If sysmergearticles does not exist, the query returns 0. A
        ''' SqlException numbered 208 with a nonzero state sets a per-instance flag, so every later
        ''' call returns False without querying; any other SqlException is rethrown.
        ''' </summary>
        Private Function IsTableSubscriptionArticle(cn As SqlConnection, TableName As String) As Boolean
            Static MergeArticlesMissing As Boolean
            If MergeArticlesMissing Then Return False
            Dim IsSub As Boolean
            Try
                Dim cmd As New SqlCommand("IF EXISTS(SELECT id FROM SysObjects WHERE name=N'sysmergearticles') " _
                    & " SELECT COUNT(*) FROM sysmergearticles AS a " _
                    & " INNER JOIN sysmergesubscriptions AS s ON s.pubid=a.pubid " _
                    & " WHERE subscriber_server=@@SERVERNAME AND s.subscriber_type=2 AND name=@TableName AND db_name=@DBName ELSE " _
                    & " SELECT 0", cn)
                cmd.Parameters.AddWithValue("@TableName", TableName)
                cmd.Parameters.AddWithValue("@DBName", m_CII.ACCTivateDatabaseName)
                ' ExecuteScalar yields either the matching-article count or the 0 from the ELSE
                ' branch.
                IsSub = CInt(cmd.ExecuteScalar()) <> 0
            Catch ex As SqlClient.SqlException
                If ex.State <> 0 And ex.Number = 208 Then
                    MergeArticlesMissing = True
                Else
                    Throw
                End If
            End Try
            Return IsSub
        End Function

        Private Delegate Function MergeTableComparer(row As DataRowView) As Boolean


#End Region

        ''' <summary>
        ''' Replaces the value of a "pwd" key (matched in any case) with "[hidden]" and leaves every
        ''' other key unchanged. Only the first occurrence is masked, and a string without that key
        ''' is returned unchanged.
        ''' </summary>
        Private Function SanitizeConnectionString(cs As String) As String
            Dim iPwd As Integer = cs.IndexOf(";pwd=", StringComparison.InvariantCultureIgnoreCase)
            If iPwd < 0 AndAlso Not cs.StartsWith("pwd=", StringComparison.InvariantCultureIgnoreCase) Then
                Return cs
            Else
                ' Moves iPwd onto the "=" of ";pwd=". When the string instead starts with "pwd=",
                ' IndexOf gave -1, so iPwd becomes 3, again the "=", and Substring(0, iPwd + 1)
                ' keeps the key. Example: "server=x;pwd=abc;db=y" gives iPwd 8 then 12, iPwdEnd
                ' 16, and the result "server=x;pwd=[hidden];db=y".
                iPwd += 4
                Dim iPwdEnd As Integer = cs.IndexOf(";"c, iPwd)
                Return cs.Substring(0, iPwd + 1) & "[hidden]" & If(iPwdEnd < 0, "", cs.Substring(iPwdEnd))
            End If
        End Function

        ''' <summary>
        ''' Pairs each enabled trigger whose name is not in m_dtTriggers' TriggerName column with
        ''' whether it is an INSTEAD OF trigger. The list is empty when every enabled trigger is
        ''' known. Names are compared exactly, since List.Contains uses case-sensitive string
        ''' equality, and without schema or table.
        ''' </summary>
        Private Function HasCustomTrigger() As List(Of Tuple(Of String, Boolean))
            Dim results As New List(Of Tuple(Of String, Boolean))
            Dim knownTriggers As New List(Of String)
            Dim sql As String = "SELECT [name], is_instead_of_trigger FROM sys.triggers WHERE is_disabled=0"
            Dim dt As DataTable = m_oDB.ExecuteWithResults(sql).Tables(0)

            ' Get a list of trigger names that are created by the application.
            For Each row As DataRow In m_dtTriggers.Rows
                knownTriggers.Add(row.Field(Of String)("TriggerName"))
            Next

            ' Collect each enabled trigger that the application did not create.
            For Each row As DataRow In dt.Rows
                Dim name As String = row.Field(Of String)("name")
                Dim is_instead_of_trigger As Boolean = row.Field(Of Boolean)("is_instead_of_trigger")
                If Not knownTriggers.Contains(name) Then
                    results.Add(Tuple.Create(name, is_instead_of_trigger))
                End If
            Next

            Return results
        End Function

        ''' <summary>
        ''' Two parser tokens count as equal when their Type matches and their Text matches ignoring
        ''' case. GetHashCode combines the type's hash with a case-insensitive hash of the text, so
        ''' tokens that Equals treats as equal always hash alike, which dictionaries, hash sets and
        ''' Distinct rely on.
        ''' </summary>
        Private Class SqlTokenComparer
            Inherits EqualityComparer(Of Parser.Token)

            Public Overrides Function Equals(x As Microsoft.SqlServer.Management.SqlParser.Parser.Token, y As Microsoft.SqlServer.Management.SqlParser.Parser.Token) As Boolean
                Return x.Type = y.Type AndAlso x.Text.Equals(y.Text, StringComparison.InvariantCultureIgnoreCase)
            End Function

            Public Overrides Function GetHashCode(obj As Microsoft.SqlServer.Management.SqlParser.Parser.Token) As Integer
                Return obj.Type.GetHashCode() Xor StringComparer.InvariantCultureIgnoreCase.GetHashCode(obj.Text)
            End Function
        End Class

    End Class

    ''' <summary>
    ''' An ObservableCollection that also implements IBindingList, so data-binding consumers get
    ''' ListChanged notifications. Sorting, searching and indexes are not supported: those members
    ''' do nothing or return fixed values, and AddNew returns Nothing.
    ''' </summary>
    Public Class ObservableBindingList(Of T)
        Inherits ObservableCollection(Of T)
        Implements IBindingList

        ''' <summary>
        ''' A cache of item positions that FastIndexOf fills and every collection change clears, so
        ''' a cached index never outlives a change.
        ''' </summary>
        Private m_ItemToIndex As New Dictionary(Of T, Integer)

        Public Sub AddIndex([property] As PropertyDescriptor) Implements IBindingList.AddIndex
            ' ignore
        End Sub

        Public Overridable Function AddNew() As Object Implements IBindingList.AddNew
            Return Nothing
        End Function

        Public Overridable ReadOnly Property AllowEdit As Boolean Implements IBindingList.AllowEdit
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property AllowNew As Boolean Implements IBindingList.AllowNew
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property AllowRemove As Boolean Implements IBindingList.AllowRemove
            Get
                Return True
            End Get
        End Property

        Public Overridable Sub ApplySort([property] As PropertyDescriptor, direction As ListSortDirection) Implements IBindingList.ApplySort
            ' ignore
        End Sub

        Public Overridable Function Find([property] As PropertyDescriptor, key As Object) As Integer Implements IBindingList.Find
            Return -1
        End Function

        Public Overridable ReadOnly Property IsSorted As Boolean Implements IBindingList.IsSorted
            Get
                Return False
            End Get
        End Property

        Public Event ListChanged As ListChangedEventHandler Implements IBindingList.ListChanged
        ''' <summary>
        ''' Lets callers raise ListChanged with their own sender and arguments.
        ''' </summary>
        Public Sub RaiseListChanged(sender As Object, e As ListChangedEventArgs)
            RaiseEvent ListChanged(sender, e)
        End Sub

        Public Overridable Sub RemoveIndex([property] As PropertyDescriptor) Implements IBindingList.RemoveIndex
            ' ignore
        End Sub

        Public Overridable Sub RemoveSort() Implements IBindingList.RemoveSort
            ' ignore
        End Sub

        Public Overridable ReadOnly Property SortDirection As ListSortDirection Implements IBindingList.SortDirection
            Get
                Return ListSortDirection.Ascending
            End Get
        End Property

        Public Overridable ReadOnly Property SortProperty As PropertyDescriptor Implements IBindingList.SortProperty
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property SupportsChangeNotification As Boolean Implements IBindingList.SupportsChangeNotification
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property SupportsSearching As Boolean Implements IBindingList.SupportsSearching
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property SupportsSorting As Boolean Implements IBindingList.SupportsSorting
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Each override below lets the base class change the list, which also raises
        ''' CollectionChanged, and then raises ListChanged with the matching type and index. A clear
        ''' is reported as Reset with index 0.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
        End Sub

        Protected Overrides Sub MoveItem(oldIndex As Integer, newIndex As Integer)
            MyBase.MoveItem(oldIndex, newIndex)
            ' The ItemMoved arguments take the new index first and the old index second.
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemMoved, newIndex, oldIndex))
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, index))
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
        End Sub

        ''' <summary>
        ''' Every action, Reset included, empties the position cache.
        ''' </summary>
        Protected Overrides Sub OnCollectionChanged(e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
            MyBase.OnCollectionChanged(e)
            Select Case e.Action
                Case Specialized.NotifyCollectionChangedAction.Add
                    m_ItemToIndex.Clear()
                Case Specialized.NotifyCollectionChangedAction.Move
                    m_ItemToIndex.Clear()
                Case Specialized.NotifyCollectionChangedAction.Remove
                    m_ItemToIndex.Clear()
                Case Specialized.NotifyCollectionChangedAction.Replace
                    m_ItemToIndex.Clear()
                Case Specialized.NotifyCollectionChangedAction.Reset
                    m_ItemToIndex.Clear()
            End Select
        End Sub

        ''' <summary>
        ''' Returns the cached index when there is one. Otherwise it asks the base IndexOf, which
        ''' gives the first matching occurrence or -1 if absent, and caches that value, -1 included,
        ''' until the next change clears it.
        ''' </summary>
        Private Function FastIndexOf(item As T) As Integer
            If m_ItemToIndex.ContainsKey(item) Then
                Return m_ItemToIndex(item)
            Else
                Dim index As Integer = MyBase.IndexOf(item)
                m_ItemToIndex.Add(item, index)
                Return index
            End If
        End Function

    End Class

End Namespace
