' SQL Server stand-in: listens on 127.0.0.1 and speaks the part of TDS that System.Data.SqlClient uses,
' running each batch on PostgreSQL (the database named at login is the PostgreSQL database).
' Settings: the port is the first argument or SQLSERVER_PORT (default 14330); further arguments are
' database templates (SchemaFromIni.vb) and .sql schema files (their view column aliases), whose column
' spellings the result sets keep.
' PG_CONNECTION: an Npgsql connection string without Database (default Host=127.0.0.1;Port=5433;Username=postgres).
' SQLSERVER_TRACE=1 prints each batch and the PostgreSQL statements made from it.
' "--ddl template.ini" prints the template's tables as PostgreSQL CREATE TABLE statements.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Public PgConnectionString As String

    Function Main(args As String()) As Integer
        If args.Length = 2 AndAlso args(0) = "--ddl" Then
            Console.Write(SchemaFromIni.Ddl(args(1)))
            Return 0
        End If
        For Each Template As String In args.Skip(1)
            If Template.EndsWith(".sql") Then
                ' the column aliases of the views in the PostgreSQL schema
                For Each M As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(IO.File.ReadAllText(Template), "\bAS\s+([A-Za-z_][A-Za-z0-9_]*)")
                    TSqlRewriter.FoldedName(M.Groups(1).Value)
                Next
            Else
                SchemaFromIni.Ddl(Template)
            End If
        Next
        Dim PortText As String = If(args.Length > 0, args(0), Environment.GetEnvironmentVariable("SQLSERVER_PORT"))
        Dim Port As Integer = If(String.IsNullOrEmpty(PortText), 14330, CInt(PortText))
        PgConnectionString = If(Environment.GetEnvironmentVariable("PG_CONNECTION"), "Host=127.0.0.1;Port=5433;Username=postgres")
        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & Port)
        Do
            Dim Client As TcpClient = Listener.AcceptTcpClient()
            Dim Session As New TdsSession(Client)
            Dim T As New Thread(AddressOf Session.Run)
            T.IsBackground = True
            T.Start()
        Loop
    End Function

End Module
