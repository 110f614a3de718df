Imports ACCTivateApp.ACCTivate

' The installation folder that the tests' start chain opens: acct.ini pointing at the SQL Server
' stand-in (stubs/SqlServer, which .ci/run starts) and the company template, and the test's user.
Public Module TestCompany
    Public Function MakeInstallationFolder(ByVal Name As String, ByVal CompanyID As String) As String
        Dim Folder = IO.Path.Combine(IO.Path.GetTempPath(), Name & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "Database"))
        IO.File.Copy(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "Database", "_AcctIntacct.ini"), IO.Path.Combine(Folder, "Database", "_AcctIntacct.ini"))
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
            Using Cmd As New Data.SqlClient.SqlCommand("DELETE FROM tbAccess WHERE ID=@ID; INSERT INTO tbAccess (ID, Name, Password, Active) VALUES (@ID, @ID, @Password, 1)", Cn)
                Cmd.Parameters.AddWithValue("@ID", Logon)
                Cmd.Parameters.AddWithValue("@Password", Password)
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module
