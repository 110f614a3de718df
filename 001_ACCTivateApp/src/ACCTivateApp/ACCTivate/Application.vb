' Application is the COM-visible entry point to the program. Construction runs in a fixed order:
' it tests write access to the data, license and log directories, then stores the configuration,
' then builds an ApplicationLicense that is handed this object. After that, most license queries
' and the register, recheck and close calls forward to that license instance. The class also
' builds company connection strings from the configuration and checks users against tbAccess. The
' ADO and ADO.NET helpers ReturnRS, ExecuteADODotNetCommand and ExecuteADODBCommand pass SQL
' through RemapTables and raise the command timeout to at least 180 seconds.
' ACCTivateInstanceInformation is a plain holder that GetACCTivateInstanceInformation fills.
Imports System.Runtime.InteropServices


Namespace ACCTivateApp.ACCTivate
''' <summary>
''' ClassInterfaceType.None means COM clients reach this class only through the interfaces it
''' implements. The fixed Guid and ProgId keep its COM registration identity stable across builds.
''' </summary>
<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.None)> _
<Guid("9932E2D7-2060-35DF-8B60-8CAA2E967BB1")> _
<ProgId("ACCTivateApp.ACCTivate.Application")> _
Public Class Application
    Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication, ILogHeader, IDisposable

#Region "Declarations"
    ''' <summary>
    ''' Set only after the directory permission checks pass. Connection building, RemapTables and
    ''' LogHeader read it.
    ''' </summary>
    Private ACCTivateConfig As ApplicationConfiguration
    ''' <summary>
    ''' Created at the end of construction. Every license property and method dereferences it, so it
    ''' must be set before any of them can work.
    ''' </summary>
    Private ApplicationLicenseInstance As ApplicationLicense
#End Region

    ''' <summary>
    ''' Returns 0 when a file can be created, written, closed and deleted in DirectoryPath. It
    ''' returns 1 when opening, writing or closing fails, and 2 when only the delete fails. Each
    ''' handler sets the result only while it is still 0, so the first failure decides the code.
    ''' Example: if the open fails, L3 sets 1 and resumes at L0. If the close then also fails, L4
    ''' leaves the 1 alone, and the function returns 1.
    ''' </summary>
    Private Shared Function TestDirectoryFileCreatePermission(ByVal DirectoryPath As String) As Integer
        Dim FileNum As Integer
        Dim FileName As String
        ' The array is declared with upper bound 1023, so it holds 1024 bytes, each set to 255
        ' below.
        Dim Buffer(1023) As Byte
        TestDirectoryFileCreatePermission = 0
        Dim I As Integer
        For I = 0 To UBound(Buffer, 1)
            Buffer(I) = 255
        Next
        ' A new GUID as the file name keeps the probe from colliding with existing files or with
        ' another process running the same test.
        FileName = System.IO.Path.Combine(DirectoryPath, Guid.NewGuid().ToString("") & ".tmp")
        FileNum = FreeFile()
        ' This handler covers both the open and the writes, so a failure in either is reported as
        ' code 1.
        On Error GoTo L3
        FileOpen(FileNum, FileName, OpenMode.Binary)
        ' Thirty writes of 1024 bytes put 30,720 bytes on disk. This means a full disk or
        ' exhausted quota also fails the test, not only a missing create permission.
        For I = 1 To 30
            FilePut(FileNum, Buffer)
        Next
L0:
        ' Each cleanup step installs its own handler, so a failing close is still followed by an
        ' attempt to delete the file.
        On Error GoTo L4
        FileClose(FileNum)
L1:
        On Error GoTo L5
        Kill(FileName)
L2:
        Exit Function
L3:
        If TestDirectoryFileCreatePermission = 0 Then TestDirectoryFileCreatePermission = 1
        Resume L0
L4:
        If TestDirectoryFileCreatePermission = 0 Then TestDirectoryFileCreatePermission = 1
        Resume L1
L5:
        ' Code 2 means the file was written but could not be removed, and a stray .tmp file may be
        ' left behind.
        If TestDirectoryFileCreatePermission = 0 Then TestDirectoryFileCreatePermission = 2
        Resume L2
    End Function

    ''' <summary>
    ''' The permission checks run before Me.ACCTivateConfig is set, so failures are logged through
    ''' the passed-in configuration. Any exception is logged and rethrown, which means the caller
    ''' never receives a half-built instance.
    ''' </summary>
    Friend Sub New(ByVal ACCTivateConfig As ApplicationConfiguration, ByVal AllocateApplicationLicense As ACCTivateApp.ACCTivateAppInterfaces.ENAllocApplicationLicense)
        Try
            Dim Msg As String
            Dim DataPathResult As Integer = TestDirectoryFileCreatePermission(ACCTivateConfig.ACCTivateDataPath)
            Dim LicensePathResult, LogPathResult As Integer
            ' The License folder is created first so the probe below can test it. A failure to
            ' create it is ignored here because the probe will then report the folder as
            ' inaccessible.
            Dim LicensePath As String = System.IO.Path.Combine(ACCTivateConfig.ACCTivateDataPath, "License")
            Try
                System.IO.Directory.CreateDirectory(LicensePath)
            Catch
            End Try
            LicensePathResult = TestDirectoryFileCreatePermission(LicensePath)
            LogPathResult = TestDirectoryFileCreatePermission(ACCTivateConfig.GetLogDirectory())
            ' The check fails if any of the three probes returned a nonzero code. Either a create
            ' or a delete failure counts.
            If Not (DataPathResult = 0 AndAlso LogPathResult = 0) OrElse LicensePathResult <> 0 Then
                Msg = "Cannot access the Acctivate data directory.  Your system administrator must add permissions for the user account '" & Environment.UserDomainName & "\" & Environment.UserName & "' logged in on the computer named '" & Environment.MachineName & "' to Modify these directories: "
                If DataPathResult <> 0 Then Msg = Msg & ACCTivateConfig.ACCTivateDataPath & ", "
                If LogPathResult <> 0 Then Msg = Msg & ACCTivateConfig.GetLogDirectory() & ", "
                If LicensePathResult <> 0 Then Msg = Msg & LicensePath & ", "
                ' Removes the trailing ", " after the last path. The condition above guarantees
                ' that at least one path was appended.
                Msg = Left(Msg, Len(Msg) - 2)
                Msg &= ".  Also double-check the security settings on shared folders and make sure disk space and disk quota have not been exceeded."
                Throw New ACCTivateException(Msg, -1610612726)
            End If
        Catch ex As Exception
            ' The log call has its own Try so that a logging failure cannot replace the original
            ' exception, which Throw then rethrows with its stack intact.
            Try
                ErrorLog.MsgLog(ACCTivateConfig, "Could not start Acctivate: " & ex.Message)
            Catch
            End Try
            Throw
        End Try
        ' Assigned before the license is built, because the MsgLog(Me, ...) calls below build
        ' their header from Configuration and License through LogHeader.
        Me.ACCTivateConfig = ACCTivateConfig
        Try
            ApplicationLicenseInstance = New ApplicationLicense(Me, AllocateApplicationLicense)
            ' The startup message is chosen in priority order: insecure, then expired (trial or
            ' full), then trial, and otherwise normal. Only the normal case can add the grace
            ' period note.
            If ApplicationLicenseInstance.INSECURE Then
                ErrorLog.MsgLog(Me, "Acctivate license acquired (Startup in insecure mode)")
            ElseIf ApplicationLicenseInstance.Expired Then
                If ApplicationLicenseInstance.Trial Then
                    ErrorLog.MsgLog(Me, "Acctivate license acquired (Startup in expired trial mode)")
                Else
                    ErrorLog.MsgLog(Me, "Acctivate license acquired (Startup in expired license mode)")
                End If
            ElseIf ApplicationLicenseInstance.Trial Then
                ErrorLog.MsgLog(Me, "Acctivate license acquired (Startup in trial mode)")
            Else
                ErrorLog.MsgLog(Me, "Acctivate license acquired (Startup" & If(ApplicationLicenseInstance.InGracePeriod, " in grace period mode", "") & ")")
            End If
        Catch ex As ACCTivateLicenseException
            ErrorLog.MsgLog(ACCTivateConfig, "Could not acquire Acctivate license: " & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses AllocateLicense by default. The parameterless overload below also builds a default
    ''' ApplicationConfiguration.
    ''' </summary>
    Friend Sub New(ByVal ACCTivateConfig As ApplicationConfiguration)
        Me.New(ACCTivateConfig, ACCTivateApp.ACCTivateAppInterfaces.ENAllocApplicationLicense.AllocateLicense)
    End Sub

    Friend Sub New()
        Me.New(New ApplicationConfiguration())
    End Sub

    Public Sub Restart()
        '*************************************************************************************
        '* Restart this application instance.
        '*************************************************************************************
        Throw New Exception("This function has not been completed.")
    End Sub

    Public Function GetLicenseOptionName(ByVal OptionNum As Integer) As String
        Return ApplicationLicense.GetLicenseOptionName(OptionNum)
    End Function

    ''' <summary>
    ''' Each private IApplication_ member forwards to the public member, so interface callers and
    ''' direct .NET callers share one implementation.
    ''' </summary>
    Private Function IApplication_GetLicenseOptionName(ByVal OptionNum As Integer) As String Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.GetLicenseOptionName
        Return GetLicenseOptionName(OptionNum)
    End Function

    ''' <summary>
    ''' Builds a fresh list on every call through UserLicense, passing this instance.
    ''' </summary>
    Private Function GetUserList() As ACCTivateApp.ACCTivateAppInterfaces.IUserInfo() Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.GetUserList
        Return UserLicense.GetUserList(Me)
    End Function

    Public Function IsAuthorized(ByVal OptionNum As ACCTivateApp.ACCTivateAppInterfaces.LicenseOption) As Boolean
        Return ApplicationLicenseInstance.IsAuthorized(OptionNum)
    End Function

    Private Function IApplication_IsAuthorized(ByVal OptionNum As ACCTivateApp.ACCTivateAppInterfaces.LicenseOption) As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.IsAuthorized
        Return IsAuthorized(OptionNum)
    End Function

    Public Sub CheckAuthorization(ByVal OptionNum As ACCTivateApp.ACCTivateAppInterfaces.LicenseOption) Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.CheckAuthorization
        If Not IsAuthorized(OptionNum) Then
            Throw New ACCTivateNotLicensedForFeatureException("Not authorized to use " & ApplicationLicense.GetLicenseOptionName(OptionNum))
        End If
    End Sub

    ''' <summary>
    ''' Succeeds as soon as any one listed option is authorized. Example: for {A, B}, with A not
    ''' authorized and B authorized, the call returns at B.
    ''' </summary>
    Public Sub CheckAuthorization(ByVal OptionNums() As ACCTivateApp.ACCTivateAppInterfaces.LicenseOption) Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.CheckAuthorization
        Dim OptionNum As ACCTivateApp.ACCTivateAppInterfaces.LicenseOption
        For Each OptionNum In OptionNums
            If IsAuthorized(OptionNum) Then Return
        Next
        ' Reached only when no option passed. The message names the last option the loop visited,
        ' or the enum's default value for an empty array.
        Throw New ACCTivateNotLicensedForFeatureException("Not authorized to use " & ApplicationLicense.GetLicenseOptionName(OptionNum))
    End Sub

#Region "ACCTivateAppInterfaces.IApplication License Class Properties"
    ReadOnly Property Trial() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.Trial
        Get
            Trial = ApplicationLicenseInstance.Trial
        End Get
    End Property

    ReadOnly Property TrialCount() As Integer Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.TrialCount
        Get
            TrialCount = ApplicationLicenseInstance.TrialCount
        End Get
    End Property

    ReadOnly Property Expired() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.Expired
        Get
            Expired = ApplicationLicenseInstance.Expired
        End Get
    End Property

    ReadOnly Property TrialExpired() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.TrialExpired
        Get
            ' Uses non-short-circuit And, so both Trial and Expired are read on every call.
            TrialExpired = ApplicationLicenseInstance.Trial And ApplicationLicenseInstance.Expired
        End Get
    End Property

    ReadOnly Property Restriction() As ACCTivateApp.ACCTivateAppInterfaces.TrialRestriction Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.Restriction
        Get
            Restriction = ApplicationLicenseInstance.Restriction
        End Get
    End Property

    ReadOnly Property LicOptionsText() As String Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.LicOptionsText
        Get
            LicOptionsText = ApplicationLicenseInstance.LicOptionsText
        End Get
    End Property

    ReadOnly Property LicOptionArray() As String() Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.LicOptionArray
        Get
            LicOptionArray = ApplicationLicenseInstance.LicOptionArray
        End Get
    End Property

    ReadOnly Property LicOptions() As String Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.LicOptions
        Get
            Return ApplicationLicenseInstance.LicOptions
        End Get
    End Property

    ''' <summary>
    ''' Despite the Get prefix, this is a property, and it implements MaxAuthorizedUsers with the
    ''' license's desktop user count.
    ''' </summary>
    ReadOnly Property GetMaxAuthorizedUsers() As Integer Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.MaxAuthorizedUsers
        Get
            Return ApplicationLicenseInstance.DesktopUserCount
        End Get
    End Property

    ReadOnly Property CurrentDesktopUserCount() As Integer Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.CurrentDesktopUserCount
        Get
            ' UBound + 1 is the array length. An empty array has UBound -1, which gives 0.
            Return UBound(UserLicense.GetUserList(Me)) + 1
        End Get
    End Property

    Public Function License() As ApplicationLicenseInformation
        Return ApplicationLicenseInstance.License
    End Function

    Private Function IApplication_License() As ACCTivateApp.ACCTivateAppInterfaces.IApplicationLicenseInformation Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.License
        Return License()
    End Function


    Public Sub RecheckLicense() Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.RecheckLicense
        ApplicationLicenseInstance.Recheck()
    End Sub

    ''' <summary>
    ''' Implements the RecheckLicense overload that takes ForceCheck and passes it to the license.
    ''' </summary>
    Public Sub RecheckLicense1(ByVal ForceCheck As Boolean) Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.RecheckLicense
        ApplicationLicenseInstance.Recheck(ForceCheck)
    End Sub

    ''' <summary>
    ''' Fills both ByRef outputs. CurrentUsers comes from UserLicense.GetUserCount, not from the
    ''' length of GetUserList.
    ''' </summary>
    Public Sub UserCount(ByRef CurrentUsers As Integer, ByRef LicensedUsers As Integer) Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.UserCount
        CurrentUsers = UserLicense.GetUserCount(Me)
        LicensedUsers = ApplicationLicenseInstance.DesktopUserCount
    End Sub

#End Region

    ''' <summary>
    ''' The company is opened first, so an unknown CompanyID fails before any logon or user license
    ''' work happens.
    ''' </summary>
    Public Function OpenUser(ByVal CompanyID As String, ByVal LogonID As String, ByVal Password As String, ByVal MachineName As String, ByVal AllocateUserLicense As Boolean) As User
        Return OpenCompany(CompanyID).OpenUser(LogonID, Password, MachineName, AllocateUserLicense)
    End Function

    Private Function IApplication_OpenUser(ByVal CompanyID As String, ByVal LogonID As String, ByVal Password As String, ByVal MachineName As String, ByVal AllocateUserLicense As Boolean) As ACCTivateApp.ACCTivateAppInterfaces.IUser Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.OpenUser
        Return OpenUser(CompanyID, LogonID, Password, MachineName, AllocateUserLicense)
    End Function

    ''' <summary>
    ''' The license is released before the shutdown message is logged. If the release fails, the
    ''' failure is logged and rethrown, and the success message is skipped.
    ''' </summary>
    Public Sub Close() Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.Close
        Try
            ApplicationLicenseInstance.Close()
            ErrorLog.MsgLog(Me, "Acctivate license released (Shutdown)")
        Catch ex As ACCTivateLicenseException
            ErrorLog.MsgLog(Me, "Could not release Acctivate license: " & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Looks up an active tbAccess row by ID and checks Password against the stored value with
    ''' VerifyPassword. The ByRef outputs are overwritten from the row only when one is found. If no
    ''' row is found, they keep the caller's values and the result is False.
    ''' </summary>
    Public Function ValidateUser(ByVal CompanyID As String, ByRef UserID As String, ByVal Password As String, ByRef SalespersonPKValue As String, ByRef RestrictBySalesperson As Boolean, ByRef GUIDAccess As System.Nullable(Of Guid)) As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.ValidateUser
        Dim DBPassword As String = Nothing
        Dim RS As SqlClient.SqlDataReader
        Dim CompanyInfo As CompanyConnectionInformation = Me.OpenCompanyConnectionInformation(CompanyID)

        ' The connection and command are disposed by Using on every path, including when the
        ' reader throws.
        Using Cn As SqlClient.SqlConnection = CompanyInfo.OpenDBConnectionADODotNet(15)
            Using Cmd As New SqlClient.SqlCommand("SELECT GUIDAccess, ID, Password, RestrictBySalesperson, GUIDSalesperson FROM tbAccess WHERE ID=@ID And Active=1", Cn)
                Cmd.CommandType = CommandType.Text
                ' The ID is sent as a varchar parameter of size 3, not concatenated into the SQL
                ' text.
                Cmd.Parameters.Add("@ID", SqlDbType.VarChar, 3)
                Cmd.Parameters("@ID").Value = UserID
                Try
                    RS = Cmd.ExecuteReader()
                    If RS.Read Then
                        ' UserID is replaced with the value as stored in the row.
                        UserID = DefaultIfNull(RS("ID"), "")
                        DBPassword = DefaultIfNull(RS("Password"), "")
                        SalespersonPKValue = DefaultIfNull(DBGUIDToString(RS("GUIDSalesperson")), "")
                        RestrictBySalesperson = RS("RestrictBySalesperson")
                        GUIDAccess = CType(RS("GUIDAccess"), Guid)
                    End If
                Catch ex As Exception
                    Debug.WriteLine(ex.Message)
                    Throw
                End Try
            End Using
        End Using
        ' DBPassword stays Nothing only when no active row was read. A NULL stored password
        ' becomes "" through DefaultIfNull and still goes to VerifyPassword.
        If IsNothing(DBPassword) Then Return False
        Return VerifyPassword(Password, DBPassword)
    End Function

    ''' <summary>
    ''' Finds an active tbAccess row by GUIDAccess alone, with no password check. It returns True as
    ''' soon as a row is read, and Return inside the Using blocks still disposes the command and
    ''' connection. If no row matches, it returns False and leaves the ByRef outputs untouched.
    ''' </summary>
    Public Function ValidateAccount(ByVal CompanyID As String, ByVal GUIDAccess As System.Guid, ByRef UserID As String, ByRef SalespersonPKValue As String, ByRef RestrictBySalesperson As Boolean) As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.ValidateAccount
        Dim RS As SqlClient.SqlDataReader
        Dim CompanyInfo As CompanyConnectionInformation = Me.OpenCompanyConnectionInformation(CompanyID)

        Using Cn As SqlClient.SqlConnection = CompanyInfo.OpenDBConnectionADODotNet(15)
            Using Cmd As New SqlClient.SqlCommand("SELECT GUIDAccess, ID, Password, RestrictBySalesperson, GUIDSalesperson FROM tbAccess WHERE GUIDAccess=@GUIDAccess And Active=1", Cn)
                Cmd.CommandType = CommandType.Text
                Cmd.Parameters.Add("@GUIDAccess", SqlDbType.UniqueIdentifier).Value = GUIDAccess
                Try
                    RS = Cmd.ExecuteReader()
                    If RS.Read Then
                        UserID = DefaultIfNull(RS("ID"), "")
                        SalespersonPKValue = DefaultIfNull(DBGUIDToString(RS("GUIDSalesperson")), "")
                        RestrictBySalesperson = RS("RestrictBySalesperson")
                        GUIDAccess = CType(RS("GUIDAccess"), Guid)
                        Return True
                    End If
                Catch ex As Exception
                    Debug.WriteLine(ex.Message)
                    Throw
                End Try
            End Using
        End Using
        Return False
    End Function

    Public ReadOnly Property Configuration() As ApplicationConfiguration
        Get
            Configuration = ACCTivateConfig
        End Get
    End Property

    Private ReadOnly Property IApplication_Configuration() As ACCTivateApp.ACCTivateAppInterfaces.IApplicationConfiguration Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.Configuration
        Get
            Return ACCTivateConfig
        End Get
    End Property

    Public Sub Register(ByVal LoginID As String, ByVal Password As String, ByVal Warn As Boolean) Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.Register
        ApplicationLicenseInstance.Register(LoginID, Password, Warn)
    End Sub

    Public Sub Unregister(ByVal LoginID As String, ByVal Password As String) Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.Unregister
        ApplicationLicenseInstance.Unregister(LoginID, Password)
    End Sub

    Public ReadOnly Property Registered() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.Registered
        Get
            Return ApplicationLicenseInstance.Registered
        End Get
    End Property

    ''' <summary>
    ''' Builds connection information from the configuration and then asks it for the Company
    ''' object.
    ''' </summary>
    Public Function OpenCompany(ByVal CompanyID As String) As Company
        '*************************************************************************************
        '* Instantiate a company object.
        '*************************************************************************************
        Return OpenCompanyConnectionInformation(CompanyID).OpenCompany()
    End Function

    ''' <summary>
    ''' A more efficient alternative to ACCTivateApp.ACCTivate.GetCompanyList
    ''' </summary>
    Public Shared Function OpenCompanyConnectionInformation(ByVal ACCTivateConfig As ApplicationConfiguration, ByVal Application As Application, ByVal CompanyID As String) As CompanyConnectionInformation
        Dim CompanyIniInfo As CompanyIniInfo
        Dim Datasource As Datasource
        Dim ServerName As String
        Dim DBName As String
        Dim DBLogin As String = ""
        Dim DBPWD As String = ""
        Dim TrustConn As Boolean

        CompanyIniInfo = ACCTivateConfig.GetCompanyIniInfo(CompanyID)
        ' A company missing from the configuration is an error, not a Nothing result.
        If CompanyIniInfo Is Nothing Then Throw New ACCTivateException("Company '" & CompanyID & "' not found in acct.ini")
        Datasource = ACCTivateConfig.GetDatasource(CompanyIniInfo.ACCTivateDatasourceName)
        ServerName = Datasource.DatabaseServer
        DBName = CompanyIniInfo.ACCTivateDatabaseName
        ' Credential rules: a company-level user ID overrides the datasource's. "*" at company
        ' level forces a trusted connection even if the datasource has a login. If both are empty,
        ' the connection is trusted. Example: the company ID is empty and the datasource user is
        ' "acct", so a SQL login is used with the datasource password.
        If CompanyIniInfo.ACCTivateDatabaseUserID = "" Then
            If Datasource.DatabaseUserID = "" Then
                TrustConn = True
            Else
                TrustConn = False
                DBLogin = Datasource.DatabaseUserID
                DBPWD = Datasource.DatabasePassword
            End If
        Else
            If CompanyIniInfo.ACCTivateDatabaseUserID = "*" Then
                TrustConn = True
            Else
                TrustConn = False
                DBLogin = CompanyIniInfo.ACCTivateDatabaseUserID
                DBPWD = CompanyIniInfo.ACCTivateDatabasePassword
            End If
        End If
        ' Wraps the configured OLE DB provider in MSDataShape. The OLE DB Services suffix is
        ' appended only when connection pooling is disabled in the configuration.
        Dim JetConnStr As String = _
          "Provider=MSDataShape;Data Provider=" & ACCTivateConfig.OLEDBProviderName & ";Data Source=" & ServerName & ";Initial Catalog=" & DBName & ";" & _
           If(TrustConn, "Trusted_Connection=yes", "uid=" & DBLogin & ";pwd=" & DBPWD) & _
           If(ACCTivateConfig.EnableConnectionPooling, "", ";OLE DB Services=-2")
        Dim AdoConnStr As String = _
          "Provider=" & ACCTivateConfig.OLEDBProviderName & ";Persist Security Info=False;Data Source=" & ServerName & ";Initial Catalog=" & DBName & ";" & _
           If(TrustConn, "Trusted_Connection=yes", "uid=" & DBLogin & ";pwd=" & DBPWD) & _
           If(ACCTivateConfig.EnableConnectionPooling, "", ";OLE DB Services=-2")
        ' In the ADO.NET string, pooling is switched explicitly with Pooling=true or false. The
        ' application name identifies these connections on the server.
        Dim ADODotNetConnStr As String = _
          "Data Source=" & ServerName & ";Initial Catalog=" & DBName & ";" & _
           If(TrustConn, "Trusted_Connection=yes", "uid=" & DBLogin & ";pwd=" & DBPWD) & _
           ";Pooling=" & If(ACCTivateConfig.EnableConnectionPooling, "true", "false") & _
           ";Application Name=Acctivate (.NET)"
        ' The reader slot receives the MSDataShape string, and both plain ADO.NET slots receive
        ' the same ADO.NET string.
        Dim Cn_ADODotNet_Reader As String = JetConnStr
        Dim Cn_ADODotNet As String = ADODotNetConnStr
        Dim Cn_ADODotNet_New As String = ADODotNetConnStr

        Return New CompanyConnectionInformation(CompanyIniInfo, _
                                                Application, _
                                                ServerName, _
                                                DBName, _
                                                DBLogin, _
                                                DBPWD, _
                                                TrustConn, _
                                                ADODotNetConnStr, _
                                                JetConnStr, _
                                                AdoConnStr, _
                                                Cn_ADODotNet_Reader, _
                                                Cn_ADODotNet, _
                                                Cn_ADODotNet_New, _
                                                "")
    End Function

    ''' <summary>
    ''' A more efficient alternative to ACCTivateApp.ACCTivate.GetCompanyList
    ''' </summary>
    Public Function OpenCompanyConnectionInformation(ByVal CompanyID As String) As CompanyConnectionInformation
        Return OpenCompanyConnectionInformation(ACCTivateConfig, Me, CompanyID)
    End Function

    Private Function IApplication_OpenCompanyConnectionInformation(ByVal CompanyID As String) As ACCTivateApp.ACCTivateAppInterfaces.ICompanyConnectionInformation Implements ACCTivateApp.ACCTivateAppInterfaces.IApplication.OpenCompanyConnectionInformation
        Return Me.OpenCompanyConnectionInformation(CompanyID)
    End Function

    ''' <summary>
    ''' Wraps the SQL text in a new ADODB.Command with the given command type and delegates to the
    ''' Command overload.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function ReturnRS(ByVal cn As ADODB.Connection, ByVal Sql As String, ByVal CursorType As ADODB.CursorTypeEnum, ByVal CursorLocation As ADODB.CursorLocationEnum, ByVal LockType As ADODB.LockTypeEnum, ByVal CommandType As ADODB.CommandTypeEnum, Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset
        Dim Cmd As New ADODB.Command
        Cmd.CommandText = Sql
        Cmd.CommandType = CommandType
        Return ReturnRS(cn, Cmd, CursorType, CursorLocation, LockType, CommandType, DisconnectedSet)
    End Function
    <CLSCompliant(False)> _
    Public Function ReturnRS(ByVal cn As ADODB.Connection, ByVal Cmd As ADODB.Command, ByVal CursorType As ADODB.CursorTypeEnum, ByVal CursorLocation As ADODB.CursorLocationEnum, ByVal LockType As ADODB.LockTypeEnum, ByVal CommandType As ADODB.CommandTypeEnum, Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset
        '*************************************************************************************
        '* Description:
        '*      Get a ADO recordset.  This function also sets command timout to at least the
        '*      default of 180 seconds.
        '* Dependencies:
        '*      This function requires a well-formed ADODB.Command
        '*************************************************************************************
        Dim RS As New ADODB.Recordset
        ' Detached recordsets keep read-only locking, and any other lock type becomes batch
        ' optimistic. Edits made after the connection is dropped can then only be sent as a batch.
        If DisconnectedSet Then
            If LockType <> ADODB.LockTypeEnum.adLockReadOnly Then LockType = ADODB.LockTypeEnum.adLockBatchOptimistic
        End If
        With RS
            .CursorLocation = CursorLocation
            With Cmd
                .ActiveConnection = cn
                ' The SQL is remapped on the command itself, so the caller's Command object keeps
                ' the remapped text afterwards.
                .CommandText = RemapTables(.CommandText)
                ' Only timeouts below 180 seconds are raised. Example: 30 becomes 180, while 600
                ' stays 600.
                If .CommandTimeout < 180 Then .CommandTimeout = 180
            End With
            Dim RT As Exception = Nothing
            Dim C As Integer = 0
            ' Retries only errors whose message contains "Connection is busy", up to 10 attempts.
            ' Success sets C to 10 to leave the loop. After retries 3, 6 and 9, it sleeps 250 ms.
            ' If all 10 attempts fail, RT still holds the last error and it is thrown below.
            While C < 10
                Try
                    RT = Nothing
                    RS.Open(Cmd, , CursorType, LockType, CommandType)
                    ' A closed recordset after Open means the statement returned no rowset.
                    ' Leaving here avoids running the same statement again.
                    If RS.State <> ADODB.ObjectStateEnum.adStateClosed Then
                        C = 10
                    Else
                        ' A statement that returns no row set has already run, so it is not run again.
                        Exit While
                    End If
                Catch ex As Exception
                    RT = ex
                    ' Any error other than a busy connection leaves the loop at once, keeping that
                    ' error in RT.
                    If RT.Message.ContainsThis("Connection is busy", True).IsFalse() Then
                        Exit While
                    Else
                        C += 1
                        ErrorLog.MsgLog("Retry {0} of Application.ReturnRS: {1}".FormatWith(C, ex.SimpleStack), Nothing)
                        If C Mod 3 = 0 Then System.Threading.Thread.Sleep(250)
                    End If
                End Try
            End While
            If RT IsNot Nothing Then
                ' The rethrown exception appends the executed SQL text to the message and keeps
                ' the original as InnerException.
                Throw New Exception(RT.Message.ConcatThis(" SQL: {0}".FormatWith(Cmd.CommandText)), RT)
            End If
        End With
        If DisconnectedSet Then
            ' Detaching the connection lets the recordset outlive the connection it was read from.
            RS.ActiveConnection = Nothing
        End If
        Return RS
    End Function

    <CLSCompliant(False)> _
    Public Function ReturnDisconnectedReadonlyRS(ByVal Cn As ADODB.Connection, ByVal Sql As String) As ADODB.Recordset
        ' Static client-batch cursor, read-only and detached. The result can be read freely after
        ' the connection closes.
        Return ReturnRS(Cn, Sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClientBatch, ADODB.LockTypeEnum.adLockReadOnly, _
                        ADODB.CommandTypeEnum.adCmdText, True)
    End Function
    <CLSCompliant(False)> _
    Public Function ReturnDisconnectedReadonlyRS(ByVal Cn As ADODB.Connection, ByVal Cmd As ADODB.Command) As ADODB.Recordset
        Return ReturnRS(Cn, Cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClientBatch, ADODB.LockTypeEnum.adLockReadOnly, _
                        ADODB.CommandTypeEnum.adCmdText, True)
    End Function

    ''' <summary>
    ''' Returns the first field of the first row, or Nothing when there are no records. The
    ''' recordset is closed before returning, so only the value escapes.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function RunSQLReturnScalar(ByVal Cn As ADODB.Connection, ByVal SQL As String) As Object
        Dim RS As ADODB.Recordset
        Dim Scalar As Object = Nothing

        RS = ReturnRS(Cn, SQL, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.CursorLocationEnum.adUseClientBatch, ADODB.LockTypeEnum.adLockReadOnly, _
                      ADODB.CommandTypeEnum.adCmdText, False)
        If HasRecords(RS, False, False) Then
            Scalar = RS.Fields(0).Value
        End If
        CloseRecordset(RS)
        Return Scalar
    End Function

    ''' <summary>
    ''' Execute a non-query SQL command using ADO.NET. 
    ''' </summary>
    Public Sub ExecuteADODotNetCommand(ByVal Cn As SqlClient.SqlConnection, ByVal Sql As String)
        ' The ExecuteADODotNetCommand overloads all end in the four-argument one. Passing Nothing
        ' as Trans runs the command outside any transaction.
        ExecuteADODotNetCommand(Cn, Nothing, Sql)
    End Sub

    ''' <summary>
    ''' Execute a non-query SQL command using ADO.NET. 
    ''' </summary>
    Public Sub ExecuteADODotNetCommand(ByVal Cn As SqlClient.SqlConnection, ByVal Trans As SqlClient.SqlTransaction, ByVal Sql As String)
        Dim Cmd As New SqlClient.SqlCommand(Sql, Cn, Trans)
        ExecuteADODotNetCommand(Cn, Trans, Cmd)
    End Sub

    Public Sub ExecuteADODotNetCommand(ByVal Cn As SqlClient.SqlConnection, ByVal Cmd As SqlClient.SqlCommand)
        ExecuteADODotNetCommand(Cn, Nothing, Cmd)
    End Sub

    ''' <summary>
    ''' Execute a non-query SQL command using ADO.NET.
    ''' </summary>
    Public Sub ExecuteADODotNetCommand(ByVal Cn As SqlClient.SqlConnection, ByVal Trans As SqlClient.SqlTransaction, ByVal Cmd As SqlClient.SqlCommand)
        ' A Nothing command is a silent no-op.
        If Cmd Is Nothing Then Return
        ' The connection and transaction are always overwritten, so any values already set on the
        ' command are replaced.
        Cmd.Connection = Cn
        Cmd.Transaction = Trans
        Cmd.CommandText = RemapTables(Cmd.CommandText)
        If Cmd.CommandTimeout < 180 Then Cmd.CommandTimeout = 180
        Try
            Call Cmd.ExecuteNonQuery()
        Catch ex1 As Exception
            ' As in ReturnRS, the executed SQL is appended to the message, and the original
            ' exception is kept as the inner one.
            Throw (New Exception(ex1.Message & " SQL: " & Cmd.CommandText, ex1))
        End Try
    End Sub

    ''' <summary>
    ''' Run an SQL mangement (insert/update/delete) using ADO, setting command timeout to 180 seconds if less
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub ExecuteADODBCommand(ByVal Cn As ADODB.Connection, ByVal Sql As String)
        Dim Cmd As New ADODB.Command
        Cmd.CommandText = Sql
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ExecuteADODBCommand(Cn, Cmd)
    End Sub

    ''' <summary>
    ''' Run an SQL mangement (insert/update/delete) using ADO, setting command timeout to 180 seconds if less
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub ExecuteADODBCommand(ByVal Cn As ADODB.Connection, ByVal Cmd As ADODB.Command)
        ' Does nothing if either the connection or the command is Nothing.
        If Cn Is Nothing OrElse Cmd Is Nothing Then Return
        With Cmd
            .ActiveConnection = Cn
            .CommandText = RemapTables(.CommandText)
            If .CommandTimeout < 180 Then .CommandTimeout = 180
        End With
        Try
            ' adExecuteNoRecords tells ADO not to build a recordset for the statement's result.
            Call Cmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
        Catch ex1 As Exception
            Throw (New Exception(ex1.Message & " SQL: " & Cmd.CommandText, ex1))
        End Try
    End Sub

    ''' <summary>
    ''' Remap tables to return correct tails using version upgrade views
    ''' </summary>
    Public Function RemapTables(ByVal Sql As String) As String
        ' Delegates to the configuration with False as the second argument. The command helpers
        ' above call this method.
        Return ACCTivateConfig.RemapTables(Sql, False)
    End Function

    ''' <summary>
    ''' Get information on this instance of ACCTivate
    ''' </summary>
    Public Function GetACCTivateInstanceInformation() As ACCTivateInstanceInformation
        ' Builds a fresh snapshot on each call: the version, the current license information, the
        ' company list and the log directory.
        Dim aii As New ACCTivateInstanceInformation
        aii.ACCTivateVersion = GetACCTivateVersion()
        aii.ApplicationLicenseInfo = Me.License()
        aii.CompanyList = ACCTivateConfig.GetCompanyList()
        aii.LogDirectory = ACCTivateConfig.GetLogDirectory()
        Return aii
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Guards against running Close more than once.
    ''' </summary>
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Close runs only on the first explicit Dispose. If Close throws, the flag below is not
        ' reached, and a later Dispose will try again.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Disposal has already released the license, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "ILogHeader Support"
    ''' <summary>
    ''' Starts from the configuration's log header and fills in current and licensed user counts,
    ''' licensee, support ID and license options. Each read calls UserCount and License again, so
    ''' every log entry reflects the state at the time it is written.
    ''' </summary>
    Public ReadOnly Property LogHeader As ErrorLog.LogHeader Implements ILogHeader.LogHeader
        Get
            LogHeader = Configuration.LogHeader
            UserCount(LogHeader.CurrentUsers, LogHeader.LicensedUsers)
            LogHeader.LicensedTo = License().LicensedTo
            LogHeader.ACCTivateSupportID = License().LoginID
            LogHeader.LicOptionsText = LicOptionsText
            LogHeader.LicOptions = LicOptions
        End Get
    End Property
#End Region

End Class

''' <summary>
''' Plain data holder with public fields. GetACCTivateInstanceInformation fills all four.
''' </summary>
Public Class ACCTivateInstanceInformation

    Public ApplicationLicenseInfo As ApplicationLicenseInformation
    Public ACCTivateVersion As Version
    Public CompanyList As DataSet
    Public LogDirectory As String

End Class

End Namespace
