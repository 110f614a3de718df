Imports System.IO
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.EDI

' EDI: X12 documents read into their segments and written back through EDI/X12.vb, and mailbox
' files sent up and fetched back through FTP.vb against vsftpd (Debian's package) on this machine,
' which the fixture starts on its own folder and port (EDI_FTP_PORT, 2121 by default).
<TestFixture>
Public Class EdiTests

    Private Const Envelope As String = "ISA*00*          *00*          *ZZ*BUYER          *ZZ*SELLER         *240101*1200*U*00401*000000007*0*P*>~"
    Private Folder As String
    Private FtpServer As Process
    Private FtpUrl As String

    <OneTimeSetUp>
    Public Sub MakeFolders()
        Folder = Path.Combine(Path.GetTempPath(), "EdiTests" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
    End Sub

    <OneTimeTearDown>
    Public Sub StopFtpServer()
        If FtpServer IsNot Nothing AndAlso Not FtpServer.HasExited Then FtpServer.Kill()
    End Sub

    Private Function ReadSegments(FileName As String) As List(Of String())
        Dim Reader As New X12("", "")
        Reader.OpenForReading(FileName)
        Dim Segments As New List(Of String())
        Dim Line() As String = Nothing
        While Reader.GetNextLine(Line)
            Segments.Add(Line)
        End While
        Return Segments
    End Function

    <Test>
    Public Sub X12OrderReadsIntoSegmentsAndWritesBack()
        Dim InFile = Path.Combine(Folder, "in850.x12")
        File.WriteAllText(InFile, Envelope & vbCrLf & "GS*PO*BUYER*SELLER*20240101*1200*7*X*004010~" & vbCrLf &
                          "ST*850*0001~BEG*00*SA*PO1**20240101~PO1*1*2*EA*3.5**VN*P1~SE*4*0001~GE*1*7~IEA*1*000000007~")
        Dim Segments = ReadSegments(InFile)
        Assert.AreEqual({"GS", "ST", "BEG", "PO1", "SE", "GE", "IEA"}, Segments.Select(Function(S) S(0)).ToArray())

        Dim OutFile = Path.Combine(Folder, "out850.x12")
        Dim Writer As New X12("SELLER", "BUYER") With {.SenderIIDQualifier = "ZZ", .SenderID = "SELLER", .ReceiverIIDQualifier = "ZZ", .ReceiverID = "BUYER", .InterchangeControlNumber = 8}
        Writer.OpenX12File(OutFile, False)
        Writer.StartGroup("PO")
        Writer.StartTransaction("850")
        For Each Segment In Segments.Where(Function(S) S(0) = "BEG" OrElse S(0) = "PO1")
            Writer.WriteLine(Segment)
        Next
        Writer.EndTransaction()
        Writer.EndGroup()
        Writer.CloseX12File()

        Dim Back = ReadSegments(OutFile)
        Assert.AreEqual({"GS", "ST", "BEG", "PO1", "SE", "GE", "IEA"}, Back.Select(Function(S) S(0)).ToArray())
        Assert.AreEqual(Segments(2), Back(2))
        Assert.AreEqual(Segments(3), Back(3))
        Assert.AreEqual("4", Back(4)(1))
        Assert.AreEqual("000000008", Back(6)(2))
    End Sub

    <Test>
    Public Sub FileWithoutInterchangeEnvelopeIsRefused()
        Dim InFile = Path.Combine(Folder, "broken850.x12")
        File.WriteAllText(InFile, "GS*PO*BUYER*SELLER*20240101*1200*7*X*004010~ST*850*0001~SE*2*0001~")
        Assert.Throws(Of X12FormatException)(Sub() ReadSegments(InFile))
    End Sub

    Private Sub StartFtpServer()
        Dim Root = Path.Combine(Folder, "ftproot")
        Directory.CreateDirectory(Path.Combine(Root, "mailbox"))
        Directory.CreateDirectory(Path.Combine(Folder, "ftpempty"))
        Process.Start("chmod", "755 " & Folder & " " & Root).WaitForExit()
        Process.Start("chmod", "777 " & Path.Combine(Root, "mailbox")).WaitForExit()
        Dim Port = If(Environment.GetEnvironmentVariable("EDI_FTP_PORT"), "2121")
        Dim Config = Path.Combine(Folder, "vsftpd.conf")
        File.WriteAllLines(Config, {"listen=YES", "listen_address=127.0.0.1", "listen_port=" & Port, "background=NO",
            "anonymous_enable=YES", "local_enable=NO", "write_enable=YES", "anon_upload_enable=YES", "anon_other_write_enable=YES",
            "anon_umask=022", "anon_world_readable_only=NO", "no_anon_password=YES", "anon_root=" & Root,
            "pasv_address=127.0.0.1", "secure_chroot_dir=" & Path.Combine(Folder, "ftpempty"), "seccomp_sandbox=NO"})
        FtpServer = Process.Start("/usr/sbin/vsftpd", Config)
        For i = 1 To 50
            Try
                Using Probe As New Net.Sockets.TcpClient("127.0.0.1", CInt(Port))
                    Exit For
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        FtpUrl = "ftp://127.0.0.1:" & Port & "/mailbox/"
    End Sub

    <Test>
    Public Sub MailboxFileGoesUpAndComesBackByFtp()
        StartFtpServer()
        Dim OutBox = Path.Combine(Folder, "out")
        Dim InBox = Path.Combine(Folder, "in")
        Directory.CreateDirectory(OutBox)
        Directory.CreateDirectory(InBox)
        File.WriteAllText(Path.Combine(OutBox, "PARTNER_856_1.txt"), "ASN" & vbTab & "PO1")
        Dim Client As New FTP("anonymous", "edi")
        Dim Errors As New List(Of String)
        AddHandler Client.Message, Sub(Message As String) Errors.Add(Message)

        Dim Sent = Client.UploadFile("PARTNER_856_1.txt", OutBox, FtpUrl)
        Dim Fetched = Client.RetrieveFiles(InBox, FtpUrl, "*.txt", True)

        Assert.IsEmpty(Errors)
        Assert.AreEqual(1, Sent.Count)
        Assert.AreEqual(1, Fetched.Count)
        Assert.AreEqual("ASN" & vbTab & "PO1", File.ReadAllText(Path.Combine(InBox, "PARTNER_856_1.txt")))
        Assert.IsEmpty(Client.RetrieveFiles(InBox, FtpUrl))
    End Sub

End Class
