' SQL Server stand-in: TDS data types, and the reader of RPC parameters and writer of response tokens.
Imports System.IO
Imports System.Numerics
Imports System.Text
Imports Npgsql

' A TDS TYPE_INFO: the type byte and its length, precision and scale.
Public Class ColumnType
    Public TypeByte As Byte
    Public MaxLength As Integer
    Public Precision As Byte = 38
    Public Scale As Byte

    Public Sub New(TypeByte As Byte, MaxLength As Integer, Optional Scale As Integer = 0)
        Me.TypeByte = TypeByte : Me.MaxLength = MaxLength : Me.Scale = CByte(Scale)
    End Sub

    Public ReadOnly Property IsPlp As Boolean
        Get
            Return MaxLength = &HFFFF AndAlso (TypeByte = &HE7 OrElse TypeByte = &HA7 OrElse TypeByte = &HA5)
        End Get
    End Property

    Public Sub WriteTypeInfo(W As BinaryWriter)
        W.Write(TypeByte)
        Select Case TypeByte
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : W.Write(CByte(MaxLength))
            Case &H6A, &H6C : W.Write(CByte(17)) : W.Write(Precision) : W.Write(Scale)
            Case &HE7, &HA7, &HEF, &HAF : W.Write(CUShort(MaxLength)) : W.Write(TdsWriter.Collation)
            Case &HA5, &HAD : W.Write(CUShort(MaxLength))
        End Select
    End Sub

    Public Sub WriteValue(W As BinaryWriter, Value As Object)
        Dim IsNull As Boolean = Value Is Nothing OrElse TypeOf Value Is DBNull
        Select Case TypeByte
            Case &H26
                If IsNull Then W.Write(CByte(0)) : Return
                W.Write(CByte(MaxLength))
                Select Case MaxLength
                    Case 1 : W.Write(Convert.ToByte(Value))
                    Case 2 : W.Write(Convert.ToInt16(Value))
                    Case 4 : W.Write(Convert.ToInt32(Value))
                    Case Else : W.Write(Convert.ToInt64(Value))
                End Select
            Case &H68
                If IsNull Then W.Write(CByte(0)) : Return
                W.Write(CByte(1)) : W.Write(CByte(If(Convert.ToBoolean(Value), 1, 0)))
            Case &H6D
                If IsNull Then W.Write(CByte(0)) : Return
                If MaxLength = 4 Then W.Write(CByte(4)) : W.Write(Convert.ToSingle(Value)) Else W.Write(CByte(8)) : W.Write(Convert.ToDouble(Value))
            Case &H6E
                If IsNull Then W.Write(CByte(0)) : Return
                Dim Units As Long = CLng(Decimal.Round(Convert.ToDecimal(Value) * 10000D))
                If MaxLength = 4 Then
                    W.Write(CByte(4)) : W.Write(CInt(Units))
                Else
                    W.Write(CByte(8)) : W.Write(CInt(Units >> 32)) : W.Write(CUInt(Units And &HFFFFFFFFL))
                End If
            Case &H6A, &H6C
                If IsNull Then W.Write(CByte(0)) : Return
                Dim D As Decimal = Decimal.Round(Convert.ToDecimal(Value), Scale)
                Dim Units As BigInteger = New BigInteger(D * CDec(Math.Pow(10, Scale)))
                Dim Bytes(15) As Byte
                Dim Magnitude As Byte() = BigInteger.Abs(Units).ToByteArray()
                Array.Copy(Magnitude, Bytes, Math.Min(16, Magnitude.Length))
                W.Write(CByte(17)) : W.Write(CByte(If(Units.Sign < 0, 0, 1))) : W.Write(Bytes)
            Case &H6F
                If IsNull Then W.Write(CByte(0)) : Return
                Dim T As DateTime = Convert.ToDateTime(Value)
                W.Write(CByte(8))
                W.Write(CInt((T.Date - New DateTime(1900, 1, 1)).TotalDays))
                W.Write(CUInt(Math.Round(T.TimeOfDay.Ticks / (TimeSpan.TicksPerSecond / 300.0))))
            Case &H24
                If IsNull Then W.Write(CByte(0)) : Return
                Dim G As Guid = If(TypeOf Value Is Guid, DirectCast(Value, Guid), Guid.Parse(Value.ToString()))
                W.Write(CByte(16)) : W.Write(G.ToByteArray())
            Case Else
                Dim Bytes As Byte() = Nothing
                If Not IsNull Then
                    Select Case TypeByte
                        Case &HA5, &HAD : Bytes = If(TypeOf Value Is Byte(), DirectCast(Value, Byte()), Encoding.UTF8.GetBytes(Value.ToString()))
                        ' Text and varchar values (&HA7, &HAF) are encoded as Latin-1 here, while
                        ' the Collation bytes name code page 1252, which SQL Server uses.
                        ' Characters that exist only in 1252, such as the euro sign, therefore do
                        ' not round-trip.
                        Case &HA7, &HAF : Bytes = Encoding.Latin1.GetBytes(TextOf(Value))
                        Case Else : Bytes = Encoding.Unicode.GetBytes(TextOf(Value))
                    End Select
                End If
                If IsPlp Then
                    If Bytes Is Nothing Then W.Write(ULong.MaxValue) : Return
                    W.Write(CULng(Bytes.Length))
                    If Bytes.Length > 0 Then W.Write(Bytes.Length) : W.Write(Bytes)
                    W.Write(0)
                Else
                    If Bytes Is Nothing Then W.Write(UShort.MaxValue) : Return
                    If Bytes.Length > MaxLength Then ReDim Preserve Bytes(MaxLength - 1)
                    W.Write(CUShort(Bytes.Length)) : W.Write(Bytes)
                End If
        End Select
    End Sub

    Private Shared Function TextOf(Value As Object) As String
        If TypeOf Value Is Boolean Then Return If(CBool(Value), "1", "0")
        If TypeOf Value Is DateTime Then Return CDate(Value).ToString("yyyy-MM-dd HH:mm:ss.fff")
        Return Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
    End Function

End Class

' One RPC parameter as the client sent it.
Public Class RpcParam
    Public Name As String
    Public IsOutput As Boolean
    Public Type As ColumnType
    Public Value As Object
End Class

' Reads the parts of a request message.
Public Class TdsReader
    Private ReadOnly m_Data As Byte()
    Private m_Pos As Integer

    Public Sub New(Data As Byte(), Start As Integer)
        m_Data = Data : m_Pos = Start
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return m_Pos >= m_Data.Length
        End Get
    End Property

    Public Function Byte1() As Byte
        m_Pos += 1
        Return m_Data(m_Pos - 1)
    End Function

    Public Function UInt16() As Integer
        m_Pos += 2
        Return BitConverter.ToUInt16(m_Data, m_Pos - 2)
    End Function

    Public Function Bytes(Count As Integer) As Byte()
        Dim Result(Count - 1) As Byte
        Array.Copy(m_Data, m_Pos, Result, 0, Count)
        m_Pos += Count
        Return Result
    End Function

    Public Function Chars(Count As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(Count * 2))
    End Function

    Public Function BVarChar() As String
        Return Chars(Byte1())
    End Function

    Public Function Param() As RpcParam
        Dim P As New RpcParam
        P.Name = BVarChar()
        P.IsOutput = (Byte1() And 1) <> 0
        Dim TypeByte As Byte = Byte1()
        Dim T As ColumnType
        Select Case TypeByte
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24, &H28
                T = New ColumnType(TypeByte, If(TypeByte = &H28, 3, Byte1()))
            Case &H6A, &H6C
                T = New ColumnType(TypeByte, Byte1()) : T.Precision = Byte1() : T.Scale = Byte1()
            Case &H29, &H2A, &H2B
                T = New ColumnType(TypeByte, 0, Byte1())
            Case &HE7, &HA7, &HEF, &HAF
                T = New ColumnType(TypeByte, UInt16()) : Bytes(5)
            Case &HA5, &HAD
                T = New ColumnType(TypeByte, UInt16())
            Case &H63, &H23, &H22
                T = New ColumnType(TypeByte, BitConverter.ToInt32(Bytes(4), 0))
                If TypeByte <> &H22 Then Bytes(5)
            Case Else
                Throw New InvalidDataException("RPC parameter type " & TypeByte & " is not handled")
        End Select
        P.Type = T
        P.Value = ReadValue(T)
        ' Output values go back as the client's type; text types without a length as nvarchar(max)
        Select Case TypeByte
            Case &H63, &H23 : P.Type = New ColumnType(&HE7, &HFFFF)
            Case &H22 : P.Type = New ColumnType(&HA5, &HFFFF)
            ' Output parameters of type date, datetime2 and datetimeoffset go back as datetime,
            ' which drops any precision finer than 1/300 second and any offset. SQL Server returns
            ' each output parameter as its declared type.
            Case &H28, &H2A, &H2B : P.Type = New ColumnType(&H6F, 8)
            ' A time output parameter goes back as nvarchar(32) text, whereas SQL Server returns
            ' it as time.
            Case &H29 : P.Type = New ColumnType(&HE7, 32)
        End Select
        Return P
    End Function

    Private Function ReadValue(T As ColumnType) As Object
        Select Case T.TypeByte
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                Dim Raw As Byte()
                If T.MaxLength = &HFFFF Then
                    Dim Total As ULong = BitConverter.ToUInt64(Bytes(8), 0)
                    If Total = ULong.MaxValue Then Return DBNull.Value
                    Dim Buffer As New MemoryStream
                    Do
                        Dim Chunk As Integer = BitConverter.ToInt32(Bytes(4), 0)
                        If Chunk = 0 Then Exit Do
                        Buffer.Write(Bytes(Chunk), 0, Chunk)
                    Loop
                    Raw = Buffer.ToArray()
                Else
                    Dim Length As Integer = UInt16()
                    If Length = &HFFFF Then Return DBNull.Value
                    Raw = Bytes(Length)
                End If
                Return Decode(T.TypeByte, Raw)
            Case &H63, &H23, &H22
                Dim Length As Integer = BitConverter.ToInt32(Bytes(4), 0)
                If Length = -1 Then Return DBNull.Value
                Return Decode(T.TypeByte, Bytes(Length))
        End Select
        Dim N As Integer = Byte1()
        If N = 0 Then Return DBNull.Value
        Dim B As Byte() = Bytes(N)
        Select Case T.TypeByte
            Case &H26
                Select Case N
                    Case 1 : Return CInt(B(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(B, 0))
                    Case 4 : Return BitConverter.ToInt32(B, 0)
                    Case Else : Return BitConverter.ToInt64(B, 0)
                End Select
            Case &H68 : Return B(0) <> 0
            Case &H6D : Return If(N = 4, CDbl(BitConverter.ToSingle(B, 0)), BitConverter.ToDouble(B, 0))
            Case &H6E
                Dim Units As Long = If(N = 4, BitConverter.ToInt32(B, 0), (CLng(BitConverter.ToInt32(B, 0)) << 32) Or BitConverter.ToUInt32(B, 4))
                Return Units / 10000D
            Case &H6A, &H6C
                Dim Magnitude(N - 1) As Byte ' the value's N - 1 bytes and a zero byte, so it reads as positive
                Array.Copy(B, 1, Magnitude, 0, N - 1)
                Dim D As Decimal = CDec(New BigInteger(Magnitude)) / CDec(BigInteger.Pow(10, T.Scale))
                Return If(B(0) = 0, -D, D)
            Case &H6F
                If N = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(B, 0)).AddMinutes(BitConverter.ToUInt16(B, 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(B, 0)).AddTicks(CLng(BitConverter.ToUInt32(B, 4) * (TimeSpan.TicksPerSecond / 300.0)))
            Case &H24 : Return New Guid(B)
            Case &H28 : Return New DateTime(1, 1, 1).AddDays(B(0) Or (CInt(B(1)) << 8) Or (CInt(B(2)) << 16))
            Case &H29, &H2A, &H2B
                Dim TimeLength As Integer = If(T.Scale <= 2, 3, If(T.Scale <= 4, 4, 5))
                Dim Units As Long = 0
                For I As Integer = TimeLength - 1 To 0 Step -1
                    Units = (Units << 8) Or B(I)
                Next
                Dim Time As TimeSpan = TimeSpan.FromTicks(Units * CLng(Math.Pow(10, 7 - T.Scale)))
                If T.TypeByte = &H29 Then Return Time
                ' For datetimeoffset (&H2B), the two offset bytes that follow the date are never
                ' read. The result is the stored UTC date and time with the offset dropped, unlike
                ' SQL Server, which keeps the offset with the value.
                Dim Days As Integer = B(TimeLength) Or (CInt(B(TimeLength + 1)) << 8) Or (CInt(B(TimeLength + 2)) << 16)
                Return New DateTime(1, 1, 1).AddDays(Days).Add(Time)
        End Select
        Return DBNull.Value
    End Function

    Private Shared Function Decode(TypeByte As Byte, Raw As Byte()) As Object
        Select Case TypeByte
            Case &HA5, &HAD, &H22 : Return Raw
            ' Reading uses the same Latin-1 mapping as writing, not the collation's code page
            ' 1252.
            Case &HA7, &HAF, &H23 : Return Encoding.Latin1.GetString(Raw)
            Case Else : Return Encoding.Unicode.GetString(Raw)
        End Select
    End Function
End Class

' Collects the tokens of one response.
Public Class TdsWriter
    ' LCID 1033, case-insensitive, accent-sensitive, sort id 52 (SQL_Latin1_General_CP1_CI_AS)
    Public Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private m_Buffer As New MemoryStream
    Private m_W As New BinaryWriter(m_Buffer)
    Public LastError As Boolean

    Public Function TakeBytes() As Byte()
        Dim Result As Byte() = m_Buffer.ToArray()
        m_Buffer.SetLength(0)
        LastError = False
        Return Result
    End Function

    Public Sub Raw(Bytes As Byte())
        m_W.Write(Bytes)
    End Sub

    Public Sub Token(Type As Byte, Body As Byte())
        m_W.Write(Type) : m_W.Write(CUShort(Body.Length)) : m_W.Write(Body)
    End Sub

    Private Shared Sub WriteBVarChar(W As BinaryWriter, S As String)
        W.Write(CByte(S.Length)) : W.Write(Encoding.Unicode.GetBytes(S))
    End Sub

    Public Sub EnvChange(Type As Byte, NewValue As String, OldValue As String)
        Dim B As New MemoryStream, W As New BinaryWriter(B)
        W.Write(Type) : WriteBVarChar(W, NewValue) : WriteBVarChar(W, OldValue)
        Token(&HE3, B.ToArray())
    End Sub

    Public Sub EnvChangeBytes(Type As Byte, NewValue As Byte(), OldValue As Byte())
        Dim B As New MemoryStream, W As New BinaryWriter(B)
        W.Write(Type) : W.Write(CByte(NewValue.Length)) : W.Write(NewValue) : W.Write(CByte(OldValue.Length)) : W.Write(OldValue)
        Token(&HE3, B.ToArray())
    End Sub

    ' DONE (FD), DONEPROC (FE) or DONEINPROC (FF); status 1 more, 2 error, &H10 count, &H20 attention
    Public Sub Done(Type As Byte, Status As Integer, Command As Integer, RowCount As Long)
        If LastError Then Status = Status Or 2
        m_W.Write(Type) : m_W.Write(CUShort(Status)) : m_W.Write(CUShort(Command)) : m_W.Write(RowCount)
        LastError = False
    End Sub

    ' Ends a batch (DONE) or an RPC (DONEPROC) after the statements' own DONE tokens.
    Public Sub FinishBatch(IsRpc As Boolean)
        Done(CByte(If(IsRpc, &HFE, &HFD)), 0, 0, 0)
    End Sub

    Public Sub ErrorToken(Number As Integer, State As Byte, SeverityClass As Byte, Message As String)
        Dim B As New MemoryStream, W As New BinaryWriter(B)
        W.Write(Number) : W.Write(State) : W.Write(SeverityClass)
        W.Write(CUShort(Message.Length)) : W.Write(Encoding.Unicode.GetBytes(Message))
        WriteBVarChar(W, "PGSTANDIN") : WriteBVarChar(W, "") : W.Write(1)
        Token(&HAA, B.ToArray())
        LastError = True
    End Sub

    ' PostgreSQL errors as the SQL Server error numbers that callers test for.
    Public Sub PgError(ex As PostgresException)
        ' Only the nine SQLSTATE codes below get a matching SQL Server number. Any other
        ' PostgreSQL error is reported as 50000, the number SQL Server uses for user-raised
        ' messages, always with state 1 and severity 16.
        Dim Number As Integer = 50000
        Select Case ex.SqlState
            Case "23505" : Number = 2627
            Case "23503" : Number = 547
            Case "23502" : Number = 515
            Case "42P01" : Number = 208
            Case "42703" : Number = 207
            Case "42883" : Number = 195
            Case "40P01" : Number = 1205
            Case "22012" : Number = 8134
            Case "42601" : Number = 102
        End Select
        ErrorToken(Number, 1, 16, ex.MessageText & If(ex.Detail IsNot Nothing, " " & ex.Detail, ""))
    End Sub

    ' Schema, in browse mode, adds each column's table (TABNAME), base name and key flag (COLINFO).
    Public Sub ColMetadata(Names As IList(Of String), Types As IList(Of ColumnType), Schema As IList(Of Npgsql.Schema.NpgsqlDbColumn))
        m_W.Write(CByte(&H81)) : m_W.Write(CUShort(Names.Count))
        For I As Integer = 0 To Names.Count - 1
            ' user type; flags: nullable, updatable, key
            Dim IsKey As Boolean = Schema IsNot Nothing AndAlso Schema(I).IsKey.GetValueOrDefault()
            m_W.Write(0) : m_W.Write(CUShort(If(IsKey, &H4008, &H9)))
            Types(I).WriteTypeInfo(m_W)
            WriteBVarChar(m_W, Names(I))
        Next
        If Schema Is Nothing Then Return
        Dim Tables As New List(Of String)
        Dim Info As New MemoryStream, W As New BinaryWriter(Info)
        For I As Integer = 0 To Names.Count - 1
            Dim C As Npgsql.Schema.NpgsqlDbColumn = Schema(I)
            Dim TableNumber As Integer = 0, Status As Integer = 0
            If C.BaseTableName Is Nothing Then
                Status = 4
            Else
                Dim Table As String = TSqlRewriter.Spelling(C.BaseTableName)
                If Not Tables.Contains(Table) Then Tables.Add(Table)
                TableNumber = Tables.IndexOf(Table) + 1
                If C.IsKey.GetValueOrDefault() Then Status = 8
            End If
            Dim BaseName As String = If(C.BaseColumnName Is Nothing, Nothing, TSqlRewriter.Spelling(C.BaseColumnName))
            If BaseName IsNot Nothing AndAlso BaseName <> Names(I) Then Status = Status Or &H20
            W.Write(CByte(I + 1)) : W.Write(CByte(TableNumber)) : W.Write(CByte(Status))
            If (Status And &H20) <> 0 Then WriteBVarChar(W, BaseName)
        Next
        Dim TabName As New MemoryStream, T As New BinaryWriter(TabName)
        For Each Table As String In Tables
            T.Write(CByte(1)) : T.Write(CUShort(Table.Length)) : T.Write(Encoding.Unicode.GetBytes(Table))
        Next
        Token(&HA4, TabName.ToArray())
        Token(&HA5, Info.ToArray())
    End Sub

    Public Sub Row(Types As IList(Of ColumnType), Values As Object())
        m_W.Write(CByte(&HD1))
        For I As Integer = 0 To Types.Count - 1
            Types(I).WriteValue(m_W, Values(I))
        Next
    End Sub

    Public Sub ReturnValue(Ordinal As Integer, P As RpcParam)
        m_W.Write(CByte(&HAC)) : m_W.Write(CUShort(Ordinal)) : WriteBVarChar(m_W, P.Name)
        m_W.Write(CByte(1)) : m_W.Write(0) : m_W.Write(CUShort(1))
        P.Type.WriteTypeInfo(m_W)
        P.Type.WriteValue(m_W, P.Value)
    End Sub

    Public Sub ReturnStatus(Value As Integer)
        m_W.Write(CByte(&H79)) : m_W.Write(Value)
    End Sub

End Class
