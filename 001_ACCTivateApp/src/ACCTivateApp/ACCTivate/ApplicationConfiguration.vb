Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

''' <summary>
''' The settings of one installation: the Acctivate folder, its acct.ini, the data and log folders
''' and the command line the host was started with. It opens the Application.
''' </summary>
''' <remarks>
''' The data folder is the ACCTivateDataPath setting of Acctivate.exe.config in the Acctivate
''' folder, else the Acctivate folder itself; the logs are kept in its Logs folder.
''' acct.ini lies in the Acctivate folder. Its sections:
''' [Global] OLEDBProvider, HostedMachineGUID.
''' [Registration] SupportID, SupportPassword.
''' [Datasources] one line Name=DatabaseProduct for each database server, whose settings are in
''' [Datasource Name]: Server, UserID, Password, Path, Prefix, Provider.
''' [QB Company] one line CompanyID=Description for each company, whose settings are in
''' [Company CompanyID]: Datasource, Database, UserID, Password and the VELVATRA keys.
''' [QB Path] CompanyID=QB file.
''' [Remap Tables] Table=View, applied to the SQL that the application runs.
''' [Update Subscription], removed once a licence is registered.
''' </remarks>
<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
<Guid(Common.ApplicationConfigurationClassGuid), ProgId("ACCTivateApp.ACCTivate.ApplicationConfiguration")>
Public Class ApplicationConfiguration
    Implements IApplicationConfiguration, ILogHeader

    Public Const IniFilename As String = "acct.ini"
    Private Const DatasourcesSection As String = "Datasources"
    Private Const RemapSection As String = "Remap Tables"
    Private Const UpdateSubscriptionSection As String = "Update Subscription"

    Private m_ApplicationName As String
    Private m_ApplicationVersion As String
    Private m_ACCTivatePath As String
    Private m_AppPath As String
    Private m_EnableConnectionPooling As Boolean
    Private m_CommandLine As String
    Private m_Ini As Dictionary(Of String, List(Of String()))
    Private m_DatasourceList As Dictionary(Of String, Datasource)

    Public Sub New()
        Me.New("", "", "", True, "", "")
    End Sub

    Public Sub New(ByVal ACCTivatePath As String)
        Me.New("", "", ACCTivatePath, True, "", "")
    End Sub

    Public Sub New(ByVal ApplicationName As String, ByVal ApplicationVersion As String)
        Me.New(ApplicationName, ApplicationVersion, "", True, "", "")
    End Sub

    Public Sub New(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String)
        Me.New(ApplicationName, ApplicationVersion, ACCTivatePath, True, "", "")
    End Sub

    Public Sub New(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean)
        Me.New(ApplicationName, ApplicationVersion, ACCTivatePath, EnableConnectionPooling, "", "")
    End Sub

    Public Sub New(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean, ByVal CommandLine As String)
        Me.New(ApplicationName, ApplicationVersion, ACCTivatePath, EnableConnectionPooling, CommandLine, "")
    End Sub

    ''' <summary>
    ''' An empty ACCTivatePath is read from the registry value that setup writes, and failing that
    ''' is the folder of this assembly. AppPath is the program folder, which holds the database
    ''' templates; it defaults to the Acctivate folder.
    ''' </summary>
    Public Sub New(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean, ByVal CommandLine As String, ByVal AppPath As String)
        If ACCTivatePath = "" Then
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Common.ACCTIVATE_REGPATH, False)
                    If key IsNot Nothing Then ACCTivatePath = CStr(key.GetValue(Common.ACCTIVATE_REGVALUE, ""))
                End Using
            Catch
            End Try
        End If
        If ACCTivatePath = "" Then ACCTivatePath = Path.GetDirectoryName(GetType(ApplicationConfiguration).Assembly.Location)
        m_ApplicationName = If(ApplicationName, "")
        m_ApplicationVersion = If(ApplicationVersion, "")
        m_ACCTivatePath = ACCTivatePath
        m_AppPath = If(AppPath <> "", AppPath, ACCTivatePath)
        m_EnableConnectionPooling = EnableConnectionPooling
        m_CommandLine = If(CommandLine, "")
        Reload()
        ErrorLog.DefaultLogDirectory = GetLogDirectory()
    End Sub

#Region "acct.ini"

    Private ReadOnly Property IniPath As String
        Get
            Return Path.Combine(m_ACCTivatePath, IniFilename)
        End Get
    End Property

    ''' <summary>
    ''' Reads acct.ini again, so that entries written since are seen.
    ''' </summary>
    Public Sub Reload()
        m_Ini = LoadINItoDictionary(IniPath)
        m_DatasourceList = New Dictionary(Of String, Datasource)(StringComparer.OrdinalIgnoreCase)
        For Each Line As String() In GetSection(DatasourcesSection)
            Dim Section As String = "Datasource " & Line(0)
            m_DatasourceList(Line(0)) = New Datasource(Line(0), Line(1),
                                                       GetValue(Section, "Server"),
                                                       GetValue(Section, "UserID"),
                                                       GetValue(Section, "Password"),
                                                       GetValue(Section, "Path"),
                                                       GetValue(Section, "Prefix"),
                                                       GetValue(Section, "Provider", OLEDBProviderName))
        Next
    End Sub

    ''' <summary>
    ''' Reads an ini file into its sections, keyed by the bracketed section name ("[Tables]"), each
    ''' holding its lines as {key, value}, split at the first "=". A missing file gives no sections.
    ''' </summary>
    Public Shared Function LoadINItoDictionary(ByVal Filepath As String) As Dictionary(Of String, List(Of String()))
        Dim Result As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)
        If Not File.Exists(Filepath) Then Return Result
        Dim Current As List(Of String()) = Nothing
        For Each RawLine As String In File.ReadAllLines(Filepath)
            Dim Line As String = RawLine.Trim()
            If Line = "" OrElse Line.StartsWith(";") Then Continue For
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                If Not Result.TryGetValue(Line, Current) Then
                    Current = New List(Of String())
                    Result.Add(Line, Current)
                End If
            ElseIf Current IsNot Nothing Then
                Dim Position As Integer = Line.IndexOf("="c)
                If Position < 0 Then
                    Current.Add(New String() {Line, ""})
                Else
                    Current.Add(New String() {Line.Substring(0, Position).Trim(), Line.Substring(Position + 1).Trim()})
                End If
            End If
        Next
        Return Result
    End Function

    Private Function GetSection(ByVal Section As String) As List(Of String())
        Dim Lines As List(Of String()) = Nothing
        If m_Ini.TryGetValue("[" & Section & "]", Lines) Then Return Lines
        Return New List(Of String())
    End Function

    Private Function GetValue(ByVal Section As String, ByVal Key As String, Optional ByVal DefaultValue As String = "") As String
        For Each Line As String() In GetSection(Section)
            If String.Equals(Line(0), Key, StringComparison.OrdinalIgnoreCase) Then Return Line(1)
        Next
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Rewrites acct.ini with the section replaced by Lines, or removed when Lines is Nothing. The
    ''' other lines of the file, comments included, stay as they are.
    ''' </summary>
    Private Sub WriteSection(ByVal Section As String, ByVal Lines As IEnumerable(Of String()))
        Dim Output As New List(Of String)
        Dim Skipping As Boolean = False
        Dim Written As Boolean = False
        Dim Header As String = "[" & Section & "]"
        If File.Exists(IniPath) Then
            For Each RawLine As String In File.ReadAllLines(IniPath)
                Dim Line As String = RawLine.Trim()
                If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                    Skipping = String.Equals(Line, Header, StringComparison.OrdinalIgnoreCase)
                    If Skipping AndAlso Not Written AndAlso Lines IsNot Nothing Then
                        Output.Add(Header)
                        Output.AddRange(Lines.Select(Function(L) L(0) & "=" & L(1)))
                        Written = True
                    End If
                    If Skipping Then Continue For
                End If
                If Not Skipping Then Output.Add(RawLine)
            Next
        End If
        If Not Written AndAlso Lines IsNot Nothing Then
            Output.Add(Header)
            Output.AddRange(Lines.Select(Function(L) L(0) & "=" & L(1)))
        End If
        File.WriteAllLines(IniPath, Output)
    End Sub

    Public Sub DeleteUpdateSubscriptionSection()
        If m_Ini.ContainsKey("[" & UpdateSubscriptionSection & "]") Then WriteSection(UpdateSubscriptionSection, Nothing)
    End Sub

#End Region

#Region "Paths and command line"

    Public ReadOnly Property CommandLine As String
        Get
            Return m_CommandLine
        End Get
    End Property

    Public ReadOnly Property EnableConnectionPooling As Boolean
        Get
            Return m_EnableConnectionPooling
        End Get
    End Property

    Public Function GetACCTivatePath() As String
        Return m_ACCTivatePath
    End Function

    Public Function GetApplicationName() As String
        Return m_ApplicationName
    End Function

    Private Function FullPath(ByVal Value As String) As String
        Return Path.GetFullPath(Path.Combine(m_ACCTivatePath, Value))
    End Function

    ''' <summary>
    ''' The data folder as it is written in Acctivate.exe.config; the Acctivate folder when the
    ''' setting or the file is missing.
    ''' </summary>
    Public ReadOnly Property RawACCTivateDataPath As String
        Get
            Try
                Dim Config As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(Path.Combine(m_ACCTivatePath, "Acctivate.exe"))
                If Config.AppSettings.Settings("ACCTivateDataPath") IsNot Nothing Then Return Config.AppSettings.Settings("ACCTivateDataPath").Value
            Catch ex As System.Configuration.ConfigurationErrorsException
            End Try
            Return m_ACCTivatePath
        End Get
    End Property

    Public ReadOnly Property ACCTivateDataPath As String
        Get
            Return FullPath(RawACCTivateDataPath)
        End Get
    End Property

    ''' <summary>
    ''' The Logs folder of the data folder, created when missing.
    ''' </summary>
    Public Function GetLogDirectory() As String
        Dim LogDirectory As String = Path.Combine(ACCTivateDataPath, "Logs")
        Try
            Directory.CreateDirectory(LogDirectory)
        Catch
        End Try
        Return LogDirectory
    End Function

    Public Function GetCustomReportDirectory() As String
        Return Path.Combine(ACCTivateDataPath, "Custom Reports")
    End Function

    ''' <summary>
    ''' The folder of the database templates (_ACCTMaster.ini, _AcctIntacct.ini) below a program
    ''' folder.
    ''' </summary>
    Public Shared Function GetTemplatePath(ByVal AcctivatePath As String) As String
        Return Path.Combine(AcctivatePath, "Database")
    End Function

    Public Function GetTemplatePath() As String
        Return GetTemplatePath(m_AppPath)
    End Function

    Public Function GetApplicationVersion() As String
        Return If(m_ApplicationVersion <> "", m_ApplicationVersion, Common.GetACCTivateVersion().ToString())
    End Function

    Public ReadOnly Property ProductTitle As String
        Get
            Return If(m_ApplicationName <> "", m_ApplicationName, "Acctivate")
        End Get
    End Property

    Public ReadOnly Property OLEDBProviderName As String
        Get
            Return GetValue("Global", "OLEDBProvider", "SQLOLEDB")
        End Get
    End Property

    ''' <summary>
    ''' Set for hosted installations, whose SQL Server cannot report its own machine GUID.
    ''' </summary>
    Public ReadOnly Property HostedMachineGUID As Guid?
        Get
            Dim Value As Guid
            If Guid.TryParse(GetValue("Global", "HostedMachineGUID"), Value) Then Return Value
            Return Nothing
        End Get
    End Property

#End Region

#Region "Registration"

    Public Function GetACCTivateSupportID() As String
        Return GetValue("Registration", "SupportID")
    End Function

    Public Function GetACCTivateSupportPassword() As String
        Return GetValue("Registration", "SupportPassword")
    End Function

    Public ReadOnly Property RegistrationInstructions As String
        Get
            Return "To register " & ProductTitle & ", choose Register from the Help menu and enter the login name and password of your support account."
        End Get
    End Property

    Public ReadOnly Property RegistrationInstructions2 As String
        Get
            Return "Please check the Internet connection of this computer and try again.  " & RegistrationInstructions
        End Get
    End Property

    ''' <summary>
    ''' A handheld may connect when the application licence includes handhelds. An Application
    ''' that is not handed in is opened for the check and closed again.
    ''' </summary>
    Public Function ValidateHandheldLicense(ByVal MachineName As String, ByVal Application As Application, ByRef Message As String) As Boolean
        Dim OwnApplication As Boolean = Application Is Nothing
        If OwnApplication Then Application = OpenApplication()
        Try
            If Application.IsAuthorized(LicenseOption.HandHeld) Then Return True
            Message = "Handheld " & MachineName & " is not licensed: the license does not include " & Application.GetLicenseOptionName(LicenseOption.HandHeld) & "."
            ErrorLog.MsgLog(Me, Message)
            Return False
        Finally
            If OwnApplication Then Application.Close()
        End Try
    End Function

#End Region

#Region "Datasources and companies"

    Public ReadOnly Property DatasourceList As Dictionary(Of String, Datasource)
        Get
            Return m_DatasourceList
        End Get
    End Property

    Public Function DatasourceExists(ByVal DatasourceName As String) As Boolean
        Return m_DatasourceList.ContainsKey(DatasourceName)
    End Function

    Public Function GetDatasource(ByVal DatasourceName As String) As Datasource
        Dim Result As Datasource = Nothing
        If Not m_DatasourceList.TryGetValue(DatasourceName, Result) Then Throw New ACCTivateException("Datasource '" & DatasourceName & "' not found in acct.ini")
        Return Result
    End Function

    ''' <summary>
    ''' Writes a new datasource entry with the settings of Source. The entry is seen after Reload.
    ''' </summary>
    Public Sub CopyDatasource(ByVal DatasourceName As String, ByVal Source As Datasource)
        Dim Names As New List(Of String())(GetSection(DatasourcesSection).Where(Function(L) Not String.Equals(L(0), DatasourceName, StringComparison.OrdinalIgnoreCase)))
        Names.Add(New String() {DatasourceName, Source.DatabaseProduct})
        WriteSection(DatasourcesSection, Names)
        WriteSection("Datasource " & DatasourceName, New String()() {
                     New String() {"Server", Source.DatabaseServer},
                     New String() {"UserID", Source.DatabaseUserID},
                     New String() {"Password", Source.DatabasePassword},
                     New String() {"Path", Source.DatabasePath},
                     New String() {"Prefix", Source.DatabasePrefix}})
    End Sub

    ''' <summary>
    ''' Returns Nothing when the company is not listed in acct.ini.
    ''' </summary>
    Public Function GetCompanyIniInfo(ByVal CompanyID As String) As CompanyIniInfo
        Dim Listed As String() = GetSection(Common.COMPANYINISECTION).FirstOrDefault(Function(L) String.Equals(L(0), CompanyID, StringComparison.OrdinalIgnoreCase))
        If Listed Is Nothing Then Return Nothing
        Dim Section As String = "Company " & Listed(0)
        Dim Info As New CompanyIniInfo(Listed(0), Listed(1),
                                       GetValue(Section, "Datasource"),
                                       GetValue(Section, "Database"),
                                       GetValue(Section, "UserID"),
                                       GetValue(Section, "Password"))
        If DatasourceExists(Info.ACCTivateDatasourceName) Then Info.SetACCTivateDatasource(GetDatasource(Info.ACCTivateDatasourceName))
        Info.SetVELVATRADatasourceName(GetValue(Section, "VELVATRADatasource"))
        If DatasourceExists(Info.VELVATRADatasourceName) Then Info.SetVELVATRADatasource(GetDatasource(Info.VELVATRADatasourceName))
        Info.SetVELVATRADatabase(GetValue(Section, "VELVATRADatabase"))
        Info.SetVELVATRAPath(GetValue(Section, "VELVATRAPath"))
        Info.SetVELVATRAUserID(GetValue(Section, "VELVATRAUserID"))
        Info.SetVELVATRAPassword(GetValue(Section, "VELVATRAPassword"))
        Info.SetQBFile(GetValue(Common.ACCOUNTINGINISECTION, Listed(0)))
        Return Info
    End Function

    ''' <summary>
    ''' The companies of acct.ini as the table "CompanyList".
    ''' </summary>
    Public Function GetCompanyList() As DataSet
        Dim Result As New DataSet("CompanyList")
        Dim Table As DataTable = Result.Tables.Add("CompanyList")
        Table.Columns.Add("CompanyID", GetType(String))
        Table.Columns.Add("CompanyDescription", GetType(String))
        Table.Columns.Add("Datasource", GetType(String))
        Table.Columns.Add("Database", GetType(String))
        For Each Line As String() In GetSection(Common.COMPANYINISECTION)
            Table.Rows.Add(Line(0), Line(1), GetValue("Company " & Line(0), "Datasource"), GetValue("Company " & Line(0), "Database"))
        Next
        Return Result
    End Function

#End Region

#Region "Master database"

    ''' <summary>
    ''' The master database is the prefix of the "Acctivate" datasource followed by "Acctivate".
    ''' </summary>
    Public Function GetMasterDBConnectionStringADODotNet() As String
        Dim ds As Datasource = GetDatasource("Acctivate")
        Return ds.GetConnectionStringADODotNet(ds.DatabasePrefix & "Acctivate", m_EnableConnectionPooling)
    End Function

    Public Function GetMasterDBSQLServerName() As String
        Return GetDatasource("Acctivate").DatabaseServer
    End Function

    ''' <summary>
    ''' The caller owns the open connection.
    ''' </summary>
    Public Function OpenMasterDBConnectionADODotNet() As SqlClient.SqlConnection
        Dim Connection As New SqlClient.SqlConnection(GetMasterDBConnectionStringADODotNet())
        Connection.Open()
        Return Connection
    End Function

#End Region

    ''' <summary>
    ''' Replaces each table named in [Remap Tables] by its view, as a whole word; Reverse maps the
    ''' views back to their tables.
    ''' </summary>
    Public Function RemapTables(ByVal Sql As String, ByVal Reverse As Boolean) As String
        If Sql = "" Then Return Sql
        For Each Line As String() In GetSection(RemapSection)
            Dim FromName As String = If(Reverse, Line(1), Line(0))
            Dim ToName As String = If(Reverse, Line(0), Line(1))
            If FromName = "" OrElse ToName = "" Then Continue For
            Sql = Regex.Replace(Sql, "(?<![\w@#$])" & Regex.Escape(FromName) & "(?![\w#$])", ToName.Replace("$", "$$"), RegexOptions.IgnoreCase)
        Next
        Return Sql
    End Function

    Public Function OpenApplication() As Application
        Return New Application(Me)
    End Function

    Public Function OpenApplication(ByVal AllocateApplicationLicense As ENAllocApplicationLicense) As Application
        Return New Application(Me, AllocateApplicationLicense)
    End Function

    Public ReadOnly Property LogHeader As ErrorLog.LogHeader Implements ILogHeader.LogHeader
        Get
            Dim Header As New ErrorLog.LogHeader
            Header.ApplicationName = ProductTitle
            Header.ApplicationVersion = GetApplicationVersion()
            Header.ACCTivatePath = m_ACCTivatePath
            Header.LogDirectory = GetLogDirectory()
            Header.MachineName = Environment.MachineName
            Header.WindowsUser = Environment.UserDomainName & "\" & Environment.UserName
            Return Header
        End Get
    End Property

End Class

End Namespace
