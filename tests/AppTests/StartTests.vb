Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

' The start through ComInterop, from the configuration to a session, against the SQL Server
' stand-in (stubs/SqlServer, which .ci/run starts). The test makes its own acct.ini and user.
<TestFixture>
Public Class StartTests

    ''' <summary>
    ''' Every test here shares this company, logon and password. The company ID must match the
    ''' [Company TEST] section that MakeInstallationFolder writes into acct.ini, and AddUser stores
    ''' the password under this logon in hashed form.
    ''' </summary>
    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "TST"
    Private Const Password As String = "pw1"
    ''' <summary>
    ''' MakeConfiguration creates these three once and every test shares them. Config is kept
    ''' because NewDBVerify takes the configuration rather than the application.
    ''' </summary>
    Private Interop As ComInterop
    Private Config As IApplicationConfiguration
    Private App As Application

    <OneTimeSetUp>
    Public Sub MakeConfiguration()
        ' Each call builds a new GUID-suffixed temp folder, so this fixture's acct.ini is never
        ' the one edited by DatabasePasswordWithABraceOpensTheCompany.
        Dim Folder = MakeInstallationFolder("StartTests", CompanyID)
        Interop = New ComInterop
        Config = Interop.NewApplicationConfiguration3("Acctivate", "1.0", Folder)
        ' The order matters: the configuration must exist before NewApplication2 takes it, and
        ' AddUser needs App to open the company connection.
        App = Interop.NewApplication2(Config, ENAllocApplicationLicense.ALLOCATION)
        AddUser(App, CompanyID, Logon, Password)
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        ' App stays Nothing if setup failed before NewApplication2 returned, hence the check.
        If App IsNot Nothing Then App.Close()
    End Sub

    <Test>
    Public Sub StartOpensASessionOnTheCompanyDatabase()
        ' The session is disposed before the user that opened it, because the Using blocks unwind
        ' from the inside out.
        Using User = OpenUser(App, CompanyID, Logon, Password)
            Using Session = User.OpenSession()
                ' Exactly one tbAccess row for the logon shows that the session's connections
                ' reach the same company database that AddUser wrote to.
                Assert.AreEqual(1, Session.Connections.ReturnDataTable("SELECT ID FROM tbAccess WHERE ID='" & Logon & "'", "tbAccess").Rows.Count)
            End Using
        End Using
    End Sub

    <Test>
    Public Sub WrongPasswordIsRefused()
        ' The password is the right one with "x" appended. App.OpenUser is called directly here,
        ' with False as its last argument where the OpenUser helper passes True.
        Assert.Throws(Of ACCTivateAuthenticationException)(Sub() App.OpenUser(CompanyID, Logon, Password & "x", Environment.MachineName, False))
    End Sub

    ' The database password in acct.ini may hold a curly brace.
    <Test>
    Public Sub DatabasePasswordWithABraceOpensTheCompany()
        ' A second folder, so the edited acct.ini affects only BraceApp and not the fixture's App.
        ' The Replace turns the datasource line Password=sa into Password=s{a}.
        Dim Folder = MakeInstallationFolder("StartTests", CompanyID)
        Dim Ini = IO.Path.Combine(Folder, "acct.ini")
        IO.File.WriteAllText(Ini, IO.File.ReadAllText(Ini).Replace("Password=sa", "Password=s{a}"))
        ' BraceApp is closed in Finally so that a failed assertion still releases it.
        Dim BraceApp = OpenApplication(Interop, Folder)
        Try
            Using Conn = BraceApp.OpenCompanyConnectionInformation(CompanyID).OpenConnections()
                ' The test passes only if the ADO.NET connection built from the brace-bearing
                ' password reports Open.
                Assert.AreEqual(Data.ConnectionState.Open, Conn.ConnectionADODotNet.State)
            End Using
        Finally
            BraceApp.Close()
        End Try
    End Sub

    <Test>
    Public Sub UpgradeHashesAPlainPasswordOnce()
        ' A raw ADO.NET connection, so the stored password can be overwritten without going
        ' through the application.
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' AddUser stored a hash; this puts the plain "pw1" back so that HashUserPasswords has
            ' something to upgrade.
            Exec(Cn, "UPDATE tbAccess SET Password=@p1 WHERE ID=@p0", Logon, Password)
            ' NewDBVerify returns an interface, and the cast to DBVerify reaches
            ' HashUserPasswords.
            Dim Verify = CType(Interop.NewDBVerify(Config), DBVerify)
            Verify.HashUserPasswords(Cn)
            Dim Hashed = Scalar(Cn, "SELECT Password FROM tbAccess WHERE ID=@p0", Logon)
            Assert.AreNotEqual(Password, Hashed)
            ' A second run must leave the stored value unchanged, so a value that is already
            ' hashed is not hashed again.
            Verify.HashUserPasswords(Cn)
            Assert.AreEqual(Hashed, Scalar(Cn, "SELECT Password FROM tbAccess WHERE ID=@p0", Logon))
        End Using
        ' Logging on with the plain password after the upgrade shows that OpenUser accepts the new
        ' stored value.
        OpenUser(App, CompanyID, Logon, Password).Dispose()
    End Sub

    <Test>
    Public Sub NextNumbersAreSuccessive()
        Dim Info = App.OpenCompanyConnectionInformation(CompanyID)
        Using Cn = Info.OpenDBConnectionADODotNet()
            ' Resets the StartTests counter so the test can rerun: prefix 'T', next number 7,
            ' range 1 to 999, NoWrap 0.
            Exec(Cn, "DELETE FROM tbNumbers WHERE NumberType=@p0; INSERT INTO tbNumbers (NumberType, Prefix, NextNumber, LowNumber, HighNumber, NoWrap) VALUES (@p0, 'T', 7, 1, 999, 0)", "StartTests")
        End Using
        ' Two calls in a row give "T007" then "T008". The prefix is followed by the number, here
        ' padded to three digits, and each call advances the counter by one.
        Assert.AreEqual("T007", Info.GetNextNumber("StartTests"))
        Assert.AreEqual("T008", Info.GetNextNumber("StartTests"))
    End Sub

    <Ignore("SMO's Server needs Microsoft.Data.SqlClient's native SNI (Windows only on net48), which mono cannot load")>
    <Test>
    Public Sub VerifyReportsTheDatabaseVersionAgainstTheTemplate()
        Dim Verify = Interop.NewDBVerify(Config)
        Verify.CompanyID = CompanyID
        Dim DBVer As String = Nothing, TemplateVer As String = Nothing
        Dim Result = Verify.Verify(DBVer, TemplateVer)
        Assert.IsNotEmpty(TemplateVer)
        ' Verify fills DBVer and TemplateVer through its ByRef arguments. Its result must equal
        ' VersionCompare with the template version first and the database version second.
        Assert.AreEqual(CType(Verify, DBVerify).VersionCompare(TemplateVer, DBVer), Result)
    End Sub

    <Test>
    Public Sub ConnectionsOpenAdoDotNetAndAdodb()
        ' OpenConnections opens both an ADO.NET connection and an ADODB connection, and both are
        ' used below.
        Using Conn = App.OpenCompanyConnectionInformation(CompanyID).OpenConnections()
            Assert.AreEqual(Data.ConnectionState.Open, Conn.ConnectionADODotNet.State)
            ' A forward-only, read-only recordset. Not EOF means the row was found.
            Dim RS = Conn.ReturnRS_FwdRO("SELECT ID FROM tbAccess WHERE ID='" & Logon & "'")
            Assert.IsFalse(RS.EOF)
            Assert.AreEqual(Logon, RS.Fields("ID").Value)
            ' ReturnRS gives an editable recordset. The Update below goes through ADODB, and the
            ' read-back through ReturnDataTable must see the new name.
            Dim Editable = Conn.ReturnRS("SELECT GUIDAccess, ID, Name FROM tbAccess WHERE ID='" & Logon & "'")
            Editable.Fields("Name").Value = "Renamed"
            Editable.Update()
            Assert.AreEqual("Renamed", Conn.ReturnDataTable("SELECT Name FROM tbAccess WHERE ID='" & Logon & "'", "tbAccess").Rows(0)("Name"))
        End Using
    End Sub

    ' A statement that returns no row set runs once through ReturnRS.
    <Test>
    Public Sub ActionStatementThroughReturnRSRunsOnce()
        Dim Info = App.OpenCompanyConnectionInformation(CompanyID)
        Using Conn = Info.OpenConnections()
            ' The counter is seeded at 7 through the ADO.NET connection held by the same Conn.
            Exec(Conn.ConnectionADODotNet, "DELETE FROM tbNumbers WHERE NumberType=@p0; INSERT INTO tbNumbers (NumberType, Prefix, NextNumber, LowNumber, HighNumber, NoWrap) VALUES (@p0, 'T', 7, 1, 999, 0)", "StartTestsRS")
            ' The UPDATE runs on a task with a 60-second wait, so a hang fails the assertion
            ' instead of blocking the run.
            Assert.IsTrue(Threading.Tasks.Task.Run(Sub() Conn.ReturnRS("UPDATE tbNumbers SET NextNumber = NextNumber + 1 WHERE NumberType='StartTestsRS'")).Wait(60000))
            ' 8 means the UPDATE ran exactly once; running it twice would leave 9.
            Assert.AreEqual(8, CInt(Scalar(Conn.ConnectionADODotNet, "SELECT NextNumber FROM tbNumbers WHERE NumberType=@p0", "StartTestsRS")))
        End Using
    End Sub

    <Test>
    Public Sub RolledBackTransactionLeavesNoRow()
        Using Conn = App.OpenCompanyConnectionInformation(CompanyID).OpenConnections()
            ' Removes any row left by an earlier run, so the count below starts from zero.
            Conn.ExecuteADODotNetCommand("DELETE FROM tbSystemOption WHERE OptionGroup='StartTests' AND [Option]='Rollback'")
            Using Trans = Conn.BeginTransaction()
                Conn.ExecuteADODotNetCommand("INSERT INTO tbSystemOption (OptionGroup, [Option], Value) VALUES ('StartTests', 'Rollback', 'x')")
            End Using
            Assert.AreEqual(0, Conn.ReturnDataTable("SELECT * FROM tbSystemOption WHERE OptionGroup='StartTests' AND [Option]='Rollback'", "o").Rows.Count)
        End Using
    End Sub

    ' A transaction that cannot join the open ADODB connection is not left behind for the next
    ' connection or command.
    <Test>
    Public Sub FailedBeginTransactionLeavesNoTransaction()
        Using Conn = App.OpenCompanyConnectionInformation(CompanyID).OpenConnections()
            ' Closing the ADODB side first makes the following BeginTransaction throw.
            Conn.ConnectionADODB.Close()
            Assert.Catch(Sub() Conn.BeginTransaction())
            ' After the failure, no ADO.NET transaction may remain on the object.
            Assert.IsNull(Conn.TransactionADODotNet)
        End Using
    End Sub

    ' When the server has ended the session, and the transaction with it, Close still closes every
    ' connection and marks the object closed, and the failed rollback still reaches the caller.
    <Test>
    Public Sub CloseAfterTheServerEndedTheTransactionClosesAll()
        ' Not in a Using, because Close is expected to throw. NoShape keeps the ADODB connection
        ' so its state can be checked afterwards.
        Dim Conn = App.OpenCompanyConnectionInformation(CompanyID).OpenConnections()
        Dim NoShape = Conn.ConnectionADODB
        ' An open transaction gives Close a rollback to attempt.
        Conn.BeginTransaction()
        Assert.Catch(Sub() Conn.ExecuteADODotNetCommand("SELECT pg_terminate_backend(@@SPID)"))
        ' Close must throw InvalidOperationException, yet the next two assertions require IsOpen
        ' to be False and the ADODB connection to be adStateClosed.
        Assert.Throws(Of InvalidOperationException)(Sub() Conn.Close())
        Assert.IsFalse(Conn.IsOpen)
        Assert.AreEqual(CInt(ADODB.ObjectStateEnum.adStateClosed), NoShape.State)
    End Sub

    ' An inner level disposed without Commit rolls back the outer Commit too.
    <Test>
    Public Sub InnerRollbackCancelsTheOuterCommit()
        Using Conn = App.OpenCompanyConnectionInformation(CompanyID).OpenConnections()
            Conn.ExecuteADODotNetCommand("DELETE FROM tbSystemOption WHERE OptionGroup='StartTests' AND [Option]='Inner'")
            Using Outer = Conn.BeginTransaction()
                ' A nested BeginTransaction on the same Conn. Its Using ends without Commit.
                Using Inner = Conn.BeginTransaction()
                    Conn.ExecuteADODotNetCommand("INSERT INTO tbSystemOption (OptionGroup, [Option], Value) VALUES ('StartTests', 'Inner', 'x')")
                End Using
                ' Outer.Commit is called, yet the count below expects no row.
                Outer.Commit()
            End Using
            Assert.AreEqual(0, Conn.ReturnDataTable("SELECT * FROM tbSystemOption WHERE OptionGroup='StartTests' AND [Option]='Inner'", "o").Rows.Count)
            ' A new transaction committed afterwards must insert normally, which shows the inner
            ' rollback does not carry over to later transactions.
            Using Trans = Conn.BeginTransaction()
                Conn.ExecuteADODotNetCommand("INSERT INTO tbSystemOption (OptionGroup, [Option], Value) VALUES ('StartTests', 'Inner', 'y')")
                Trans.Commit()
            End Using
            Assert.AreEqual(1, Conn.ReturnDataTable("SELECT * FROM tbSystemOption WHERE OptionGroup='StartTests' AND [Option]='Inner'", "o").Rows.Count)
        End Using
    End Sub

End Class
