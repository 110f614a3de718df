Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Data.SqlClient
Imports System.Text
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.IO

Namespace ACCTivateApp.ACCTivate
Partial Public Class DBVerify
    Implements IDBVerify, IDBVerifyEventHookup

#Region " Private/public member variables and declarations "

    Private m_comObjects As New Dictionary(Of Integer, IDBVerifyEvents)
    Private m_comCookie As Integer
    ''' <summary>
    ''' This field is Shared, so each call to the configuration constructor replaces it for every
    ''' DBVerify instance.
    ''' </summary>
    Private Shared m_ApplicationConfig As ApplicationConfiguration
    Public Property CompanyID As String Implements IDBVerify.CompanyID
        Get
            Return m_CompanyID
        End Get
        Set(value As String)
            m_CompanyID = value

            ' An empty CompanyID selects the master database and master template; any other value
            ' selects that company's connection and the company template. m_ApplicationConfig and
            ' m_DataPath must be set before this setter runs.
            If value = "" Then
                m_CII = Nothing
                m_DBConnect = m_ApplicationConfig.GetMasterDBConnectionStringADODotNet
                m_TemplatePath = Path.Combine(m_DataPath, MasterTemplateName)
            Else
                m_CII = m_ApplicationConfig.GetCompanyIniInfo(value)
                With Application.OpenCompanyConnectionInformation(m_ApplicationConfig, Nothing, value)
                    m_DBConnect = .ConnectionStringADODotNet
                End With
                m_TemplatePath = Path.Combine(m_DataPath, SQLTemplateName)
            End If

        End Set
    End Property
    Private m_CII As CompanyIniInfo
    Private m_TemplateINI As Dictionary(Of String, List(Of String()))

    'schema list
    Private m_dtTables As DataTable
    Private m_dictSchemaBoundViewDependents As Dictionary(Of String, List(Of String))
    Private m_dtIndexes As DataTable
    Private m_dtIndexColumns As DataTable
    Private m_dtTriggers As DataTable
    Private m_dtViews As DataTable
    Private m_dtViewIndexes As DataTable
    Private m_dtViewIndexColumns As DataTable
    Private m_dtStoredProcs As DataTable

    Private m_oServer As Server
    Private m_oDB As Database
    Private m_strSQLPlatform As String
    Private WithEvents m_oBackup As Backup
    'the Backup used for tracking how the backup is doing
    Private WithEvents m_oRestore As Restore
    ' the Restore command used to restore the archive
    Private m_strBackupDatabase As String
    Private m_nCurrentCount As Integer
    Private m_nTotalCount As Integer

    Private m_DataPath As String
    Private m_CompanyID As String       'use CompanyID property
    Private m_DBConnect As String       'ditto
    Private m_TemplatePath As String    'ditto
    Private m_LockFileStream As FileStream = Nothing
    Private m_LicenseLogin As String

    Private Const m_LinkDBName As String = ""

    Private Const JetProvider As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
    Private Const JetTemplateName = "_AcctIntacct.mdb"

    Private Const MasterTemplateName As String = "_ACCTMaster.ini"
    Private Const SQLTemplateName = "_AcctIntacct.ini"
    Private Const GetCompanyDLLVersionSql As String = "IF EXISTS(SELECT * FROM sys.objects WHERE name = 'fnCompanyDbFunctionsVersion' AND type = 'FS') SELECT dbo.fnCompanyDbFunctionsVersion() ELSE SELECT -1"

    Private Const FeedbackServer As String = "exceptions.vendor.example"
    Private Const FeedbackPath As String = "/ACCTFeedback/"
#End Region 'Member variables

    Public Sub New()
        m_comObjects = New Dictionary(Of Integer, IDBVerifyEvents)
        m_comCookie = 0
        AddHandler StatusLog, AddressOf OnStatusLog
    End Sub

    Public Sub New(ApplicationConfig As ApplicationConfiguration)
        Me.New()
        m_ApplicationConfig = ApplicationConfig
        m_DataPath = ApplicationConfig.GetTemplatePath()
        ' This must follow the m_DataPath assignment, because the setter combines m_DataPath with
        ' the template file name.
        CompanyID = ""
    End Sub

#Region " SQL Server specific functions and subs "

    Public Function ServerExists(ByVal ServerID As String) As Boolean
        ' Called by the VB6 unit

        ' Create a server object and then see if we can connect to it.
        Dim oServer As Server = GetSmoServer(ServerID)

        Try
            ' Any failure, including a rejected login, is reported as False rather than thrown.
            oServer.ConnectionContext.Connect()
            oServer.ConnectionContext.Disconnect()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function GetSmoServer() As Server
        Dim ConnectString As String

        ' Strip off the database name if it's in the name.

        Dim nIndex As Integer = m_DBConnect.IndexOf(";Initial Catalog=")
        ' This removes the catalog pair so SMO connects at server level. For example, "Data
        ' Source=S;Initial Catalog=Co;User ID=u" becomes "Data Source=S;User ID=u". The match is
        ' case-sensitive and needs the leading semicolon, so a "Database=" key, or a catalog
        ' listed first, is left in place.
        If nIndex >= 0 Then
            ConnectString = m_DBConnect.Substring(0, nIndex)

            ' Searching from nIndex + 1 skips the semicolon that starts ";Initial Catalog=". If
            ' the catalog is the last pair, nothing follows it and nothing is appended.
            Dim nIndex2 As Integer = m_DBConnect.IndexOf(";"c, nIndex + 1)

            If nIndex2 >= 0 Then
                ConnectString &= m_DBConnect.Substring(nIndex2)
            End If
        Else
            ConnectString = m_DBConnect
        End If

        Return New Server(New ServerConnection(New Microsoft.Data.SqlClient.SqlConnection(ConnectString)))
    End Function

    Private Function GetSmoServer(ByVal ServerID As String) As Server
        ' Strangely, a server connection made from a connection string doesn't yield the same connection properties
        ' as an instance made from parameters.  In particular, username and password.
        ' Don't want to expose the password by using the connectionstring, what are we going to do
        ' to handle this situation?

        If ServerID.IsEmpty Then
            ' With no ServerID, the server is taken from the current m_DBConnect.
            Return GetSmoServer()
        End If

        Dim ds As Datasource = m_ApplicationConfig.GetDatasource(ServerID)

        Dim sc As ServerConnection

        ' With no user ID, the connection uses Windows authentication. Otherwise it uses the
        ' stored SQL login.
        If ds.DatabaseUserID = "" Then
            sc = New ServerConnection(ds.DatabaseServer)
        Else
            sc = New ServerConnection(ds.DatabaseServer, ds.DatabaseUserID, ds.DatabasePassword)
        End If

        Return New Server(sc)
    End Function

#End Region 'SQL Server specific

#Region " Public Functions called by the application"

    Public Function VerifyInProgressStation() As String Implements IDBVerify.VerifyInProgressStation
        ' If someone else is in the middle of configuring this database
        ' for the first time, then the lock file will be present.  Otherwise, 
        ' it will not be.  Also, if the configuration failed miserably, then the file name 
        ' will be left behind.  We'll differentiate between those two situations by
        ' trying to open the file with various degrees of exclusive access.  If we can't even
        ' open the file for write access, then someone is still verifying that database.
        ' Otherwise, if we can open it but not read it, then an earlier verify failed.  
        ' Otherwise, if we can read the file contents, then the first action of another verify that failed 
        ' is recorded in that file.  We're assuming that if the file is present but inaccessible by writing 
        ' or reading, then that file is represents an unsuccessful Verify.

        ' This function is called from CWParent::PickOptionButtonClick.

        Dim ServerDBName As String = If(m_CompanyID = "", "Acctivate", m_CII.ACCTivateDatabaseName)
        ' The master database shares this naming scheme under the name "Acctivate", so its lock
        ' file is Verify_Acctivate.lck.
        Dim LockFileName As String = Path.Combine(m_ApplicationConfig.ACCTivateDataPath, "Verify_" & ServerDBName & ".lck")

        ' With no lock file, no verify is running and the result is "".
        If Not File.Exists(LockFileName) Then
            Return ""
        End If
        ' Opening for write only fails while another process holds write access. Success therefore
        ' means no verify is running.
        Try
            ' Try to open the file with write exclusive access.  If that fails, then return the DB name
            ' for our caller.  We're fine with being too paranoid.

            Using fslock As New FileStream(LockFileName, FileMode.Open, FileAccess.Write, FileShare.Read)
                Return ""
            End Using
        Catch ep As FileNotFoundException
            ' The file was deleted between the Exists check and the open.
            Return ""
        Catch ex As Exception
            ' Any other failure falls through to the read attempt below.
            Debug.WriteLine(ex.ToString)
        End Try

        Try
            ' FileShare.ReadWrite allows reading while another station still holds the file open
            ' for writing.
            Using fslock As New FileStream(LockFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim buf(63) As Byte
                Dim i As Integer
                ' Only the first 64 bytes are read, so longer content is cut off. A multi-byte
                ' UTF-8 character split at that boundary will not decode cleanly.
                i = fslock.Read(buf, 0, buf.Length)
                Return Encoding.UTF8.GetString(buf, 0, i)
            End Using
        Catch ex As Exception
            ' The result is still non-empty, so a caller treating non-empty as "in progress" stays
            ' blocked.
            Return "Unknown error " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Checks updatable parts of the company DB schema to see if an update is neccessary
    ''' </summary>
    ''' <param name="DBVer">the current version of the DB schema.  This will also the database version that will be updated.</param>
    ''' <param name="TemplateVer">the intended version of the DB schema</param>
    ''' <returns>0 if no update is necessary, 1 if an update is necessary, -1 if DBVer is later than TemplateVer</returns>
    ''' <remarks></remarks>
    Public Function Verify(ByRef DBVer As String, ByRef TemplateVer As String) As Integer Implements IDBVerify.Verify

        ' Check the version of the template file.

        TemplateVer = Common.GetINIString(m_TemplatePath, "Global", "Version")

        If TemplateVer = "" Then
            Throw New ACCTivateException("Could not get version of template " & m_TemplatePath, -2147220992)
        End If

        ' These assignments set m_oServer, m_strSQLPlatform and m_oDB, which later operations on
        ' this instance rely on.
        m_oServer = GetSmoServer()
        m_strSQLPlatform = m_oServer.Platform
        m_oDB = m_oServer.Databases(GetCSValue(m_DBConnect, "Database", "Initial Catalog"))
        DBVer = GetDBVersion(m_DBConnect)

        ' Missing CLR functions return 1 even when the versions match, which forces an update.
        If Not CheckCLRFunctions() Then
            SendStatus(DBVStatusTypes.DBVWarning, DBVObjectTypes.DBVUnkObject, m_CompanyID, "CLR functions not found; forcing database update")
            Return 1
        End If

        ' The template path we get is the common directory (%ProgramFiles%\Common Files\ACCTivate\) version
        ' and either the Jet database, or for SQL vesions, the .INI version of the folder in question.

        Return VersionCompare(TemplateVer, DBVer)
    End Function

    Private Function GetDBVersion(ConnectString As String) As String
        Using cn As New SqlConnection(ConnectString)
            cn.Open()
            ' The row with the highest RecordID holds the current version.
            Using cm As New SqlCommand("SELECT TOP 1 CurrentVersion FROM [~Version] ORDER BY RecordID DESC", cn)
                Try
                    ' An empty version table yields "".
                    Return If(CStr(cm.ExecuteScalar()), "")
                Catch ex As SqlException
                    'here we check for the condition of a missing table
                    If ex.Number = 208 And ex.State <> 0 Then
                        'no version table indicates no database version
                        Return ""
                    Else
                        ' Error 208 is SQL Server's invalid object name error. Every other SQL
                        ' error is rethrown without a status message.
                        Throw
                    End If
                Catch ex As Exception
                    ' Non-SQL errors are reported under the SanitizeConnectionString form, not the
                    ' raw connection string.
                    SendStatus(DBVStatusTypes.DBVError, DBVObjectTypes.DBVUnkObject, SanitizeConnectionString(ConnectString), ex.Message)
                    Throw
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' This reads the company template's version, never the master template's.
    ''' </summary>
    Public Shared Function GetTemplateVersion(AcctivatePath As String) As String
        Return Common.GetINIString(Path.Combine(ApplicationConfiguration.GetTemplatePath(AcctivatePath), SQLTemplateName), "Global", "Version")
    End Function

    ''' <summary>
    ''' Compares two version numbers of the format x.y.z
    ''' </summary>
    ''' <param name="v1"></param>
    ''' <param name="v2"></param>
    ''' <returns>1 if v1 is higher than v2;-1 if v2 is higher than v1;0 if they are the same.</returns>
    ''' <remarks></remarks>
    Public Function VersionCompare(v1 As String, v2 As String) As Integer
        ' Support non VELVATRA versions that are missing
        If v1 = "" Then v1 = "0.0.0"
        ' Treating a missing version as 0.0.0 makes a database without one compare lower than any
        ' template.
        If v2 = "" Then v2 = "0.0.0"
        Dim Ver1() As String = v1.Split(New Char() {"."c})
        Dim Ver2() As String = v2.Split(New Char() {"."c})
        ' Only three segments are compared. Fewer than three raise IndexOutOfRangeException, a
        ' non-numeric segment raises FormatException, and a fourth segment is ignored. Segments
        ' compare numerically, so "5.2.10" versus "5.2.9" gives 1.
        For i As Integer = 0 To 2
            ' The algorithim in the VB.NET spec uses Sgn() and subtraction
            ' Make sure we mimic the EXACT operations.
            Dim Segment1, Segment2 As Integer
            Segment1 = Int32.Parse(Ver1(i))
            Segment2 = Int32.Parse(Ver2(i))
            Dim iRes As Integer = Math.Sign(Segment1 - Segment2)
            If iRes <> 0 Then
                Return iRes
            End If
        Next i
        ' Versions are identical
        Return 0
    End Function

    Private Sub SendStatus(MsgType As DBVStatusTypes, DBObject As DBVObjectTypes, ObjectName As String, Message As String)
        ' Simply relay the status message to a VB6 (and possibly .NET) unit.

        ' The percent complete is optional.
        If m_nTotalCount > 0 Then
            ' For example, 7 of 40 items gives Floor(17.5) = 17. A zero total reports 0 instead of
            ' dividing by zero.
            RaiseEvent StatusLog(MsgType, DBObject, ObjectName, Message, CInt(Math.Floor(CDbl(m_nCurrentCount) / m_nTotalCount * 100)))
        Else
            RaiseEvent StatusLog(MsgType, DBObject, ObjectName, Message, 0)
        End If
    End Sub

    ''' <summary>
    ''' This method always throws.
    ''' </summary>
    Public Function VerifyVELVATRA(ByRef LastVELVATRAVer As String, ByRef VELVATRAVer As String) As Boolean Implements IDBVerify.VerifyVELVATRA
        Throw New Exception("VerifyVELVATRA is unimplemented in non-VELVATRA editions")
    End Function

    ''' <summary>
    ''' Updates the DB structure to match the template.
    ''' </summary>
    ''' <param name="DBVersion">the current and updated version of the DB schema.</param>
    ''' <remarks></remarks>
    Public Sub Update(ByRef DBVersion As String, RelinkVELVATRAViews As Boolean) Implements IDBVerify.Update
        ' The flag is set outside the Try, but once set, the Finally always clears it, even when
        ' the update fails.
        SetVerifyInProgress(True)
        Try
            ' Entry point for the updating the template database and all the company database.
            ' But, it seems that updating the company DBs is done by the application in its own inefficient way.
            m_oServer = GetSmoServer()
            ' These calls make SMO load the listed properties in the initial collection query,
            ' instead of fetching them per object later.
            m_oServer.SetDefaultInitFields(GetType(Table), m_oServer.DatabaseEngineEdition, {"ID"})

            m_oServer.SetDefaultInitFields(GetType(Column), m_oServer.DatabaseEngineEdition, {"Name", "DataType", "Length", "NumericPrecision", "NumericScale", "Identity", "Nullable", "RowGuidCol"})

            m_oServer.SetDefaultInitFields(GetType(Index), m_oServer.DatabaseEngineEdition, {"ID", "IndexKeyType", "IsUnique"})

            m_oServer.SetDefaultInitFields(GetType(IndexedColumn), m_oServer.DatabaseEngineEdition, {"Name", "IsIncluded"})

            m_oServer.SetDefaultInitFields(GetType(Trigger), m_oServer.DatabaseEngineEdition, {"ID", "AnsiNullsStatus", "QuotedIdentifierStatus", "Text"})

            m_oServer.SetDefaultInitFields(GetType(View), m_oServer.DatabaseEngineEdition, {"ID", "AnsiNullsStatus", "QuotedIdentifierStatus", "Text"})

            m_oServer.SetDefaultInitFields(GetType(StoredProcedure), m_oServer.DatabaseEngineEdition, {"ID", "AnsiNullsStatus", "QuotedIdentifierStatus", "Text"})

            m_oServer.SetDefaultInitFields(GetType(UserDefinedFunction), m_oServer.DatabaseEngineEdition, {"ID", "AnsiNullsStatus", "QuotedIdentifierStatus", "Text"})

            m_strSQLPlatform = m_oServer.Platform
            m_oDB = m_oServer.Databases(GetCSValue(m_DBConnect, "Database", "Initial Catalog"))

            UpdateSQL(DBVersion, RelinkVELVATRAViews)
        Catch ex As Exception
            ' All nested exception messages are joined with " --> " into a single message.
            Throw New ACCTivateException(Common.GetAllExceptionMessages(ex, " --> "), ex)
        Finally
            SetVerifyInProgress(False)
        End Try
    End Sub

    Private Function GetLastVELVATRAVersion() As String
        Try
            Using cnDB As New SqlConnection(m_DBConnect)
                cnDB.Open()
                ' This selects the same latest-RecordID row as GetDBVersion.
                Dim cmdVersion As New SqlCommand("SELECT VELVATRAVersion FROM [~Version] WHERE RecordID=(SELECT MAX(RecordID) FROM [~Version])", cnDB)
                Return Common.DefaultIfNull(cmdVersion.ExecuteScalar(), "")
            End Using
        Catch ex As Exception
            SendStatus(DBVStatusTypes.DBVError, DBVObjectTypes.DBVUnkObject, SanitizeConnectionString(m_DBConnect), ex.Message)
            ' Failures are reported through StatusLog and return "" instead of throwing.
            Return ""
        End Try
    End Function

#End Region 'Public Functions

#Region " Property procedures"

#End Region 'Property procedures

#Region " Private Helper functions "

#Region " Database structure creation and alteration routines "

    Private Function GetPathToSqlServerDll(SqlServerName As String) As String
        Dim strIntegrationPath As String = m_ApplicationConfig.GetACCTivatePath
        Dim strSqlFunctionDLLDir As String = Common.ForceUNCName(Path.Combine(strIntegrationPath, "AcctivateSqlFunctions.dll"))

        ' Only UNC paths are rewritten. Any other path is returned unchanged.
        If strSqlFunctionDLLDir.StartsWith("\\") Then
            ' Deal with the fact that we only have write access as an administrator when we're on the local machine.

            Dim strMachine As String = Environment.MachineName
            Dim drive As String = ""
            Dim strLocalPath As String = ""
            Common.GetLocalPath(strSqlFunctionDLLDir, strLocalPath, drive)


            ' The instance name is dropped, so "SRV\SQLEXPRESS" compares as "SRV".
            Dim hostnameParts() As String = SqlServerName.Split("\"c)
            Dim sqlHostName As String = hostnameParts(0)
            If sqlHostName.Equals("(local)", StringComparison.InvariantCultureIgnoreCase) OrElse
            sqlHostName.Equals("localhost", StringComparison.InvariantCultureIgnoreCase) Then
                ' "(local)" and "localhost" are mapped to this machine's name so they can match
                ' the share's host.
                sqlHostName = strMachine
            End If

            If strLocalPath.Equals("localhost", StringComparison.InvariantCultureIgnoreCase) Then
                strLocalPath = strMachine
            End If

            If strLocalPath.Equals(sqlHostName, StringComparison.InvariantCultureIgnoreCase) Then
                ' When the SQL Server host is the share's host, the local form from GetLocalPath
                ' is returned in place of the UNC path.
                strSqlFunctionDLLDir = drive
            End If
        End If
        Return strSqlFunctionDLLDir
    End Function


    ''' <summary>
    ''' The company database's CLR functions are there when it answers the version of their assembly.
    ''' </summary>
    Private Function CheckCLRFunctions() As Boolean
        Using cn As New SqlConnection(m_DBConnect)
            cn.Open()
            Using cm As New SqlCommand(GetCompanyDLLVersionSql, cn)
                Return CInt(cm.ExecuteScalar()) >= 0
            End Using
        End Using
    End Function

    Private Function SQLAssemblyExists(ByVal AssemblyName As String) As Boolean
        Using cn As New SqlConnection(m_DBConnect)
            cn.Open()
            Using cm As New SqlCommand("SELECT COUNT(*) FROM sys.assemblies WHERE name=@name", cn)
                cm.Parameters.AddWithValue("@name", AssemblyName)
                Return CInt(cm.ExecuteScalar()) > 0
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Loads the SQL function assembly from its file into the company database, replacing the one
    ''' registered under the same name. Without the file this is only reported.
    ''' </summary>
    Private Sub RegisterSQLAssembly(ByVal CreatingCompany As Boolean)
        Dim strDLL As String = GetPathToSqlServerDll(If(CreatingCompany, m_ApplicationConfig.GetMasterDBSQLServerName(), GetCSValue(m_DBConnect, "Server", "Data Source")))
        If Not File.Exists(strDLL) Then
            SendStatus(DBVStatusTypes.DBVWarning, DBVObjectTypes.DBVUnkObject, m_CompanyID, "SQL function assembly not found: " & strDLL)
            Exit Sub
        End If
        Dim strName As String = Path.GetFileNameWithoutExtension(strDLL)
        Using cn As New SqlConnection(m_DBConnect)
            cn.Open()
            Using cm As New SqlCommand(If(SQLAssemblyExists(strName), "ALTER", "CREATE") & " ASSEMBLY [" & strName & "] FROM @Bits", cn)
                cm.Parameters.Add("@Bits", SqlDbType.VarBinary, -1).Value = File.ReadAllBytes(strDLL)
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Replaces each plain password in tbAccess (a null one is the empty password, as ValidateUser
    ''' reads it) by the hash that VerifyPassword checks. One already hashed is left as it is, so
    ''' the upgrade can run again.
    ''' </summary>
    Friend Sub HashUserPasswords(ByVal dbConnect As SqlConnection)
        Dim Plain As New Dictionary(Of Guid, String)
        Using cm As New SqlCommand("SELECT GUIDAccess, Password FROM tbAccess", dbConnect)
            Using rd As SqlDataReader = cm.ExecuteReader()
                While rd.Read()
                    Dim Password As String = Common.DefaultIfNull(rd("Password"), "")
                    If Not Common.IsPasswordHash(Password) Then Plain.Add(rd.GetGuid(0), Password)
                End While
            End Using
        End Using
        For Each Access In Plain
            Using cm As New SqlCommand("UPDATE tbAccess SET Password = @Password WHERE GUIDAccess = @GUIDAccess", dbConnect)
                cm.Parameters.AddWithValue("@Password", Common.HashPassword(Access.Value))
                cm.Parameters.AddWithValue("@GUIDAccess", Access.Key)
                cm.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Reports the row counts of the company's main tables, the usage figures, in the status log.
    ''' </summary>
    Private Sub CollectUsageMetricsExistingConnection(ByVal dbConnect As SqlConnection)
        For Each strTable As String In {"tbCustomer", "tbProduct", "tbOrders", "tbShipment"}
            Using cm As New SqlCommand("SELECT COUNT(*) FROM " & strTable, dbConnect)
                SendStatus(DBVStatusTypes.Info, DBVObjectTypes.DBVUnkObject, strTable, "Usage: " & CInt(cm.ExecuteScalar()) & " rows")
            End Using
        Next
    End Sub

    ''' <summary>
    ''' The metrics service is outside this program, so nothing is sent.
    ''' </summary>
    Private Sub SendUsageMetricsIfParticipatingExistingConnection(ByVal dbConnect As SqlConnection)
    End Sub

    ''' <summary>
    ''' Lists, for each table, the schema-bound views that reference it, so that
    ''' DeleteSchemaBoundViewsReferencing can drop them before the table changes.
    ''' </summary>
    Private Sub GetSchemaBoundViewDependencies()
        m_dictSchemaBoundViewDependents = New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        Using cn As New SqlConnection(m_DBConnect)
            cn.Open()
            Using cm As New SqlCommand("SELECT OBJECT_NAME(d.referenced_id), v.name FROM sys.sql_expression_dependencies d JOIN sys.views v ON v.object_id=d.referencing_id WHERE OBJECTPROPERTY(v.object_id,'IsSchemaBound')=1", cn)
                Using rd = cm.ExecuteReader()
                    While rd.Read()
                        If Not m_dictSchemaBoundViewDependents.ContainsKey(rd.GetString(0)) Then m_dictSchemaBoundViewDependents(rd.GetString(0)) = New List(Of String)
                        m_dictSchemaBoundViewDependents(rd.GetString(0)).Add(rd.GetString(1))
                    End While
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Moves each import source's plain credit card encryption key into its template's option
    ''' Source/EncryptionKeyEnc, encrypted as ShoppingCartTemplate.CCEncryptionKey reads it, and
    ''' empties the plain column.
    ''' </summary>
    Private Sub EncryptCCEncryptionKeys(ByVal dbConnect As SqlConnection)
        Dim Keys As New DataTable
        Using da As New SqlDataAdapter("SELECT TemplateID, EncryptionKey FROM tbImportSourceFile WHERE COALESCE(EncryptionKey,'')<>''", dbConnect)
            da.Fill(Keys)
        End Using
        For Each Row As DataRow In Keys.Rows
            Using cm As New SqlCommand("DELETE FROM tbImportTemplateOptions WHERE TemplateID=@TemplateID AND OptionGroup='Source' AND [Option]='EncryptionKeyEnc'; " &
                                       "INSERT INTO tbImportTemplateOptions (TemplateID, OptionGroup, [Option], Value) VALUES (@TemplateID, 'Source', 'EncryptionKeyEnc', @Value); " &
                                       "UPDATE tbImportSourceFile SET EncryptionKey=NULL WHERE TemplateID=@TemplateID", dbConnect)
                cm.Parameters.AddWithValue("@TemplateID", Row("TemplateID"))
                cm.Parameters.AddWithValue("@Value", Common.EncryptPassword(CStr(Row("EncryptionKey")), "PASSWORD_ENCRYPTION_KEY_PLACEHOLDER"))
                cm.ExecuteNonQuery()
            End Using
        Next
    End Sub

#End Region 'DB Creation/alteration functions

#End Region 'Private helper functions

End Class
End Namespace
