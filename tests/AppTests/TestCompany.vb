Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

' The installation folder that the tests' start chain opens: acct.ini pointing at the SQL Server
' stand-in (stubs/SqlServer, which .ci/run starts), the company template and the store transforms, and the test's user.
Public Module TestCompany
    Public Function MakeInstallationFolder(ByVal Name As String, ByVal CompanyID As String) As String
        Dim Folder = IO.Path.Combine(IO.Path.GetTempPath(), Name & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "Database"))
        IO.File.Copy(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "Database", "_AcctIntacct.ini"), IO.Path.Combine(Folder, "Database", "_AcctIntacct.ini"))
        IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "XmlTransforms"))
        For Each Xslt In IO.Directory.GetFiles(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "XmlTransforms"))
            IO.File.Copy(Xslt, IO.Path.Combine(Folder, "XmlTransforms", IO.Path.GetFileName(Xslt)))
        Next
        IO.File.WriteAllLines(IO.Path.Combine(Folder, "acct.ini"), {
            "[Datasources]", "Acctivate=SQL Server",
            "[Datasource Acctivate]", "Server=127.0.0.1," & If(Environment.GetEnvironmentVariable("SQLSERVER_PORT"), "14330"),
            "UserID=sa", "Password=sa", "Prefix=Demo",
            "[QB Company]", CompanyID & "=Test",
            "[Company " & CompanyID & "]", "Datasource=Acctivate", "Database=" & If(Environment.GetEnvironmentVariable("COMPANY_DB"), "acctivate")})
        Return Folder
    End Function

    Public Sub AddUser(ByVal App As Application, ByVal CompanyID As String, ByVal Logon As String, ByVal Password As String)
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            Exec(Cn, "DELETE FROM tbAccess WHERE ID=@p0; INSERT INTO tbAccess (ID, Name, Password, Active) VALUES (@p0, @p0, @p1, 1)", Logon, Common.HashPassword(Password))
        End Using
    End Sub

    ' The start chain of StartTests: the application on an installation folder, the test's user,
    ' and their closing.
    Public Function OpenApplication(ByVal Interop As ComInterop, ByVal Folder As String) As Application
        Return Interop.NewApplication2(Interop.NewApplicationConfiguration3("Acctivate", "1.0", Folder), ENAllocApplicationLicense.ALLOCATION)
    End Function

    Public Function OpenUser(ByVal App As Application, ByVal CompanyID As String, ByVal Logon As String, ByVal Password As String) As User
        Return CType(App.OpenUser(CompanyID, Logon, Password, Environment.MachineName, True), User)
    End Function

    Public Sub CloseAll(ByVal Session As Session, ByVal User As User, ByVal App As Application)
        If Session IsNot Nothing Then Session.Dispose()
        If User IsNot Nothing Then User.Dispose()
        If App IsNot Nothing Then App.Close()
    End Sub

    ' The program's settings (My.MySettings) given the values of app.config: Mono's settings provider reads the
    ' runner's own .config, so they are read from the file itself (the run's configuration may already be loaded without them).
    Public Function LoadSettings() As Configuration.SettingsBase
        Dim Settings = CType(GetType(Application).Assembly.GetType("My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.SettingsBase)
        For Each Setting As Configuration.SettingElement In CType(Configuration.ConfigurationManager.OpenExeConfiguration(GetType(TestCompany).Assembly.Location).GetSection("applicationSettings/My.MySettings"), Configuration.ClientSettingsSection).Settings
            Settings(Setting.Name) = Setting.Value.ValueXml.InnerText
        Next
        Return Settings
    End Function

    ' Runs SQL with the values as parameters @p0, @p1...
    Public Sub Exec(ByVal Cn As Data.SqlClient.SqlConnection, ByVal Sql As String, ByVal ParamArray Values() As Object)
        Using Cmd = Command(Cn, Sql, Values)
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(ByVal Cn As Data.SqlClient.SqlConnection, ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Using Cmd = Command(Cn, Sql, Values)
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    Private Function Command(ByVal Cn As Data.SqlClient.SqlConnection, ByVal Sql As String, ByVal Values() As Object) As Data.SqlClient.SqlCommand
        Command = New Data.SqlClient.SqlCommand(Sql, Cn)
        For i = 0 To Values.Length - 1
            Command.Parameters.AddWithValue("@p" & i, Values(i))
        Next
    End Function

    ' The host's part of a file import: the rows of the file, read as its source-file settings say
    ' (the first line names the fields), shaped by the template's map and converted by its document,
    ' then imported one by one by the import that Make gives (a row that did not convert is not
    ' imported). Returns each row's errors, Nothing for a row without.
    Public Function ImportFile(ByVal Interop As ComInterop, ByVal Session As Session, ByVal TemplateID As String, ByVal FilePath As String, ByVal Make As Func(Of IImportDocument, IImport)) As ArrayList
        Dim Source = Interop.NewImportSourceFile(), Rows As New ArrayList
        Source.SetFilenameAndAutoDetect(FilePath, "")
        Using Parser As New FileIO.TextFieldParser(Source.FilePath) With {.Delimiters = {Source.Delimiter}, .HasFieldsEnclosedInQuotes = Source.TextQualifier <> ""}
            Dim Names = Parser.ReadFields()
            Do Until Parser.EndOfData
                Dim Fields = Parser.ReadFields()
                Rows.Add(New Hashtable(Enumerable.Range(0, Names.Length).ToDictionary(Function(i) Names(i), Function(i) Fields(i))))
            Loop
        End Using
        Dim Mapping = Interop.NewImportMapping(Session)
        DirectCast(Mapping, DataExchange.Import.ImportMapping).TemplateID = TemplateID
        Dim Document = Interop.NewImportDocument(Session, Mapping)
        Dim Shaped = Document.ShapeRows(Rows), Found As New ArrayList, Converted As New ArrayList, Errors As New ArrayList
        Document.ConvertRows(Errors, Shaped, Found, Converted)
        Dim Import = DirectCast(Make(Document), DataExchange.Import.Import)
        For i = 0 To Shaped.Count - 1
            If Errors(i) Is Nothing Then Import.ImportRow(Errors(i), Shaped(i), Converted(i), Found(i))
        Next
        Import.FinishImport()
        Return Errors
    End Function
End Module
