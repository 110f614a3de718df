' SQL Server stand-in: one client connection. Reads TDS messages (PRELOGIN, LOGIN7, SQL batch, RPC,
' transaction manager request, attention) and answers with TDS tokens; the SQL runs in BatchRunner.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Npgsql

Public Class TdsSession

    Private ReadOnly m_Client As TcpClient
    Private ReadOnly m_Stream As NetworkStream
    Private m_PacketSize As Integer = 4096
    Public ReadOnly Out As New TdsWriter
    Private m_Runner As BatchRunner

    Public Sub New(Client As TcpClient)
        m_Client = Client
        m_Stream = Client.GetStream()
    End Sub

    ' Messages are read on their own thread, so an attention can cancel the statement that runs.
    Private ReadOnly m_Messages As New Concurrent.BlockingCollection(Of (Type As Byte, Msg As Byte(), Reset As Boolean))

    Private Sub ReadMessages()
        Try
            Do
                Dim Type As Byte
                Dim Reset As Boolean = False
                Dim Msg As Byte() = ReadMessage(Type, Reset)
                If Msg Is Nothing Then Exit Do
                If Environment.GetEnvironmentVariable("SQLSERVER_TRACE") = "1" Then Console.WriteLine(DateTime.Now.ToString("ss.fff") & " message " & Type)
                If Type = 6 AndAlso m_Runner IsNot Nothing Then m_Runner.Cancel()
                m_Messages.Add((Type, Msg, Reset))
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
        Finally
            m_Messages.CompleteAdding()
        End Try
    End Sub

    Public Sub Run()
        Dim Reader As New Threading.Thread(AddressOf ReadMessages) With {.IsBackground = True}
        Reader.Start()
        Try
            For Each Item In m_Messages.GetConsumingEnumerable()
                Dim Type As Byte = Item.Type, Msg As Byte() = Item.Msg
                If Item.Reset AndAlso m_Runner IsNot Nothing Then m_Runner.Reset()
                Select Case Type
                    Case 18 : PreLogin()
                    Case 16 : Login(Msg)
                    Case 1 : SqlBatch(Msg)
                    Case 3 : Rpc(Msg)
                    Case 14 : TransactionRequest(Msg)
                    Case 6 : Out.Done(&HFD, &H20, 0, 0)
                    Case Else : Throw New InvalidDataException("TDS message type " & Type & " is not handled")
                End Select
                Send()
            Next
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If m_Runner IsNot Nothing Then m_Runner.Dispose()
            m_Client.Close()
        End Try
    End Sub

    ' A message is one or more packets; the last one has status bit 1 (end of message). Status bit 8
    ' asks to reset the session (a pooled connection opened again).
    Private Function ReadMessage(ByRef Type As Byte, ByRef Reset As Boolean) As Byte()
        Dim Body As New MemoryStream
        Dim Header(7) As Byte
        Do
            If Not ReadFull(Header, 8) Then Return Nothing
            Type = Header(0)
            Reset = Reset OrElse (Header(1) And 8) <> 0
            Dim Length As Integer = (CInt(Header(2)) << 8) Or Header(3)
            Dim Payload(Length - 9) As Byte
            If Not ReadFull(Payload, Length - 8) Then Return Nothing
            Body.Write(Payload, 0, Length - 8)
            If (Header(1) And 1) <> 0 Then Return Body.ToArray()
        Loop
    End Function

    Private Function ReadFull(Buffer As Byte(), Count As Integer) As Boolean
        Dim Offset As Integer = 0
        While Offset < Count
            Dim N As Integer = m_Stream.Read(Buffer, Offset, Count - Offset)
            If N = 0 Then Return False
            Offset += N
        End While
        Return True
    End Function

    ' Sends the tokens written so far as one tabular result message (type 4), split into packets.
    Private Sub Send()
        Dim Data As Byte() = Out.TakeBytes()
        Dim Offset As Integer = 0, PacketId As Integer = 1
        Do
            Dim Count As Integer = Math.Min(m_PacketSize - 8, Data.Length - Offset)
            Dim Last As Boolean = Offset + Count >= Data.Length
            ' Bytes 4 and 5 (the SPID) are always 0 here, while SQL Server puts the session's
            ' process id there.
            Dim Header As Byte() = {4, CByte(If(Last, 1, 0)), CByte((Count + 8) >> 8), CByte((Count + 8) And 255), 0, 0, CByte(PacketId And 255), 0}
            m_Stream.Write(Header, 0, 8)
            m_Stream.Write(Data, Offset, Count)
            Offset += Count
            PacketId += 1
            If Last Then Exit Do
        Loop
    End Sub

    ' Answer: version 15.0, no encryption, no MARS.
    Private Sub PreLogin()
        Dim Options As Byte()() = {New Byte() {0, 15, 0, 0, 0, 0, 0}, New Byte() {1, 2}, New Byte() {2, 0}, New Byte() {3}, New Byte() {4, 0}}
        Dim Offset As Integer = Options.Length * 5 + 1
        Dim Body As New MemoryStream
        For Each O As Byte() In Options
            Body.Write({O(0), CByte(Offset >> 8), CByte(Offset And 255), 0, CByte(O.Length - 1)}, 0, 5)
            Offset += O.Length - 1
        Next
        Body.WriteByte(&HFF)
        For Each O As Byte() In Options
            Body.Write(O, 1, O.Length - 1)
        Next
        Out.Raw(Body.ToArray())
    End Sub

    ' LOGIN7: the database named there selects the PostgreSQL database; user and password are not checked.
    Private Sub Login(Msg As Byte())
        Dim RequestedSize As Integer = BitConverter.ToInt32(Msg, 8)
        Dim DbOffset As Integer = BitConverter.ToUInt16(Msg, 68), DbLength As Integer = BitConverter.ToUInt16(Msg, 70)
        Dim Database As String = Encoding.Unicode.GetString(Msg, DbOffset, DbLength * 2)
        ' A login without a database name goes to master in this stub. SQL Server instead uses the
        ' login's default database.
        If Database = "" Then Database = "master"
        Try
            m_Runner = New BatchRunner(Out, Database.ToLowerInvariant())
        Catch ex As PostgresException
            Out.ErrorToken(4060, 1, 11, "Cannot open database """ & Database & """ requested by the login. " & ex.MessageText)
            Out.Done(&HFD, 2, 0, 0)
            Return
        End Try
        If RequestedSize >= 512 AndAlso RequestedSize <= 32767 Then m_PacketSize = RequestedSize
        Out.EnvChange(1, Database, "master")
        Out.EnvChangeBytes(7, TdsWriter.Collation, {})
        Out.EnvChange(2, "us_english", "")
        Out.EnvChange(4, m_PacketSize.ToString(), "4096")
        ' LOGINACK: interface SQL, TDS 7.4, program name, version 15.0
        Dim Ack As New MemoryStream
        Ack.WriteByte(1)
        Ack.Write({&H74, 0, 0, 4}, 0, 4)
        Dim Name As Byte() = Encoding.Unicode.GetBytes("Microsoft SQL Server")
        Ack.WriteByte(CByte(Name.Length \ 2))
        Ack.Write(Name, 0, Name.Length)
        Ack.Write({15, 0, 0, 0}, 0, 4)
        Out.Token(&HAD, Ack.ToArray())
        Out.Done(&HFD, 0, 0, 0)
    End Sub

    ' TDS 7.2+ requests start with ALL_HEADERS; its first 4 bytes give its whole length.
    Private Shared Function SkipHeaders(Msg As Byte()) As Integer
        Return BitConverter.ToInt32(Msg, 0)
    End Function

    Private Sub SqlBatch(Msg As Byte())
        Dim Start As Integer = SkipHeaders(Msg)
        m_Runner.Run(Encoding.Unicode.GetString(Msg, Start, Msg.Length - Start), New List(Of RpcParam), False)
        Out.FinishBatch(False)
    End Sub

    ' RPC: sp_executesql (id 10), sp_prepexec (13), sp_execute (12), sp_prepare (11), sp_unprepare (15) or a procedure by name.
    Private Sub Rpc(Msg As Byte())
        Dim R As New TdsReader(Msg, SkipHeaders(Msg))
        Dim NameLength As Integer = R.UInt16()
        Dim ProcName As String = Nothing, ProcId As Integer = 0
        If NameLength = &HFFFF Then ProcId = R.UInt16() Else ProcName = R.Chars(NameLength)
        R.UInt16() ' option flags
        Dim Params As New List(Of RpcParam)
        While Not R.AtEnd
            Params.Add(R.Param())
        End While
        Select Case ProcId
            Case 10
                Dim Sql As String = CStr(Params(0).Value)
                m_Runner.Run(Sql, Params.Skip(If(Params.Count > 1, 2, 1)).ToList(), True)
            Case 11, 13
                ' @handle OUTPUT, @params, @stmt, then values: the statement is kept as its own handle
                Dim Handle As Integer = m_Runner.Prepare(CStr(Params(2).Value))
                Params(0).Value = Handle
                Out.ReturnValue(0, Params(0))
                If ProcId = 13 Then m_Runner.Run(CStr(Params(2).Value), Params.Skip(3).ToList(), True)
            Case 12
                m_Runner.Run(m_Runner.Prepared(CInt(Params(0).Value)), Params.Skip(1).ToList(), True)
            ' sp_unprepare does nothing here, so the handle is never released. SQL Server frees
            ' the prepared statement.
            Case 15
            Case 0
                m_Runner.RunProcedure(ProcName, Params)
            Case Else
                Throw New InvalidDataException("RPC procedure id " & ProcId & " is not handled")
        End Select
        If ProcId <> 11 AndAlso ProcId <> 13 Then
            For I As Integer = 0 To Params.Count - 1
                If Params(I).IsOutput Then Out.ReturnValue(I, Params(I))
            Next
        End If
        Out.FinishBatch(True)
    End Sub

    ' Transaction manager: 5 begin, 7 commit, 8 rollback, 9 save; a name's length is given in bytes.
    Private Sub TransactionRequest(Msg As Byte())
        Dim R As New TdsReader(Msg, SkipHeaders(Msg))
        Dim RequestType As Integer = R.UInt16()
        Try
            Select Case RequestType
                ' The isolation level byte of a begin request is read and then ignored. SQL Server
                ' starts the transaction at the requested level.
                Case 5 : R.Byte1() : m_Runner.BeginTransaction()
                Case 7 : m_Runner.CommitTransaction()
                Case 8
                    Dim Name As String = R.Chars(R.Byte1() \ 2)
                    If Name = "" Then m_Runner.RollbackTransaction() Else m_Runner.RollbackTo(Name)
                Case 9 : m_Runner.Save(R.Chars(R.Byte1() \ 2))
            End Select
            Out.Done(&HFD, 0, 0, 0)
        Catch ex As PostgresException
            Out.PgError(ex)
            Out.Done(&HFD, 2, 0, 0)
        End Try
    End Sub

End Class
