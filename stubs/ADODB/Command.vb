' Stand-in for the ADODB COM library: Command, Parameters and Parameter. A command runs as a
' System.Data.SqlClient command; the "?" markers of the text become @P1, @P2... in order.
Imports System.Data.SqlClient
Imports System.Text

Namespace ADODB

    ''' <summary>
    ''' Only SQL Server is reached, through SqlClient, and adCmdUnknown or any command type other
    ''' than adCmdTable and adCmdStoredProc is sent as plain SQL text, whereas ADO lets the provider
    ''' work out whether the text names a table, a procedure or a statement.
    ''' </summary>
    Public Class Command
        Private m_Parameters As New Parameters

        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdUnknown
        Public Property CommandTimeout As Integer = 30
        ''' <summary>
        ''' Prepared is stored but never read in this stub, unlike ADO, which asks the provider to
        ''' compile the command before its first run.
        ''' </summary>
        Public Property Prepared As Boolean

        Public ReadOnly Property Parameters As Parameters
            Get
                Return m_Parameters
            End Get
        End Property

        Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As DataTypeEnum = DataTypeEnum.adEmpty, Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            ' an array of values passed here stands for the parameters' values, in order
            If TypeOf Parameters Is Object() Then
                For n As Integer = 0 To DirectCast(Parameters, Object()).Length - 1
                    m_Parameters(n).Value = DirectCast(Parameters, Object())(n)
                Next
            End If
            ' Only the adExecuteNoRecords bit of Options is read here; ADO also takes a
            ' CommandTypeEnum value in Options, which overrides CommandType for that run.
            If Options <> -1 AndAlso (Options And ExecuteOptionEnum.adExecuteNoRecords) <> 0 Then
                Using Cmd As SqlCommand = CreateSqlCommand(ActiveConnection)
                    RecordsAffected = Cmd.ExecuteNonQuery()
                    CopyOutputs(Cmd)
                End Using
                Return Nothing
            End If
            Dim RS As New Recordset
            RS.Open(Me, , CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            Return RS
        End Function

        ''' <summary>Builds the SqlClient command; "?" outside quotes, brackets and comments is a parameter.</summary>
        Friend Function CreateSqlCommand(ByVal Cn As Connection, Optional ByVal Text As String = Nothing) As SqlCommand
            If Cn Is Nothing OrElse Cn.SqlConnection Is Nothing Then Throw New InvalidOperationException("The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            If Text Is Nothing Then Text = CommandText
            Dim Cmd As New SqlCommand With {.Connection = Cn.SqlConnection, .CommandTimeout = CommandTimeout}
            If CommandType = CommandTypeEnum.adCmdTable Then
                Text = "SELECT * FROM " & Text
            ElseIf CommandType = CommandTypeEnum.adCmdStoredProc Then
                Text = "EXEC " & Text & String.Join(",", Enumerable.Repeat(" ?", m_Parameters.Count))
            End If
            Dim SB As New StringBuilder
            Dim n As Integer = 0
            Dim i As Integer = 0
            While i < Text.Length
                Dim c As Char = Text(i)
                Dim Two As String = If(i + 1 < Text.Length, Text.Substring(i, 2), "")
                Dim SpanEnd As Integer = -2
                If c = "'"c OrElse c = """"c OrElse c = "["c Then
                    SpanEnd = Text.IndexOf(If(c = "["c, "]"c, c), i + 1)
                ElseIf Two = "--" Then
                    SpanEnd = Text.IndexOf(vbLf, i)
                ElseIf Two = "/*" Then
                    SpanEnd = Text.IndexOf("*/", i + 2)
                    If SpanEnd >= 0 Then SpanEnd += 1
                ElseIf c = "?"c AndAlso n < m_Parameters.Count Then
                    n += 1
                    SB.Append("@P" & n)
                    Dim P As Parameter = m_Parameters(n - 1)
                    Cmd.Parameters.Add(P.ToSqlParameter("@P" & n))
                    If CommandType = CommandTypeEnum.adCmdStoredProc AndAlso P.Direction <> ParameterDirectionEnum.adParamInput Then SB.Append(" OUTPUT")
                    i += 1
                    Continue While
                End If
                If SpanEnd = -2 Then
                    SB.Append(c)
                    i += 1
                Else
                    If SpanEnd = -1 Then SpanEnd = Text.Length - 1
                    SB.Append(Text, i, SpanEnd - i + 1)
                    i = SpanEnd + 1
                End If
            End While
            Cmd.CommandText = SB.ToString
            Return Cmd
        End Function

        Friend Sub CopyOutputs(ByVal Cmd As SqlCommand)
            For n As Integer = 1 To Cmd.Parameters.Count
                Dim SP As SqlParameter = Cmd.Parameters(n - 1)
                If SP.Direction <> ParameterDirection.Input Then m_Parameters(n - 1).Value = Field.ToAdoValue(SP.Value)
            Next
        End Sub
    End Class

    ''' <summary>The interop assembly's creatable class for Command.</summary>
    Public Class CommandClass
        Inherits Command
    End Class

    Public Class Parameters
        Implements IEnumerable
        Private m_List As New List(Of Parameter)

        Public Sub Append(ByVal Parameter As Object)
            m_List.Add(DirectCast(Parameter, Parameter))
        End Sub

        Public Sub Delete(ByVal Index As Object)
            m_List.Remove(Item(Index))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Parameter
            Get
                If TypeOf Index Is String Then
                    Dim P As Parameter = m_List.Find(Function(X) String.Equals(X.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If P Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                    Return P
                End If
                ' An ordinal out of range throws ArgumentOutOfRangeException from the list in this
                ' stub, not the "Item cannot be found" error that ADO raises for a bad name or
                ' ordinal.
                Return m_List(CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator
        End Function
    End Class

    Public Class Parameter
        Public Property Name As String = ""
        Public Property Type As DataTypeEnum
        Public Property Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
        Public Property Size As Integer
        Public Property Value As Object
        Public Property Precision As Byte
        Public Property NumericScale As Byte

        Friend Function ToSqlParameter(ByVal ParameterName As String) As SqlParameter
            Dim SP As New SqlParameter(ParameterName, Field.ToSqlDbType(Type))
            If Size > 0 Then SP.Size = Size
            If Precision > 0 Then SP.Precision = Precision
            If NumericScale > 0 Then SP.Scale = NumericScale
            Select Case Direction
                Case ParameterDirectionEnum.adParamOutput : SP.Direction = ParameterDirection.Output
                Case ParameterDirectionEnum.adParamInputOutput : SP.Direction = ParameterDirection.InputOutput
                Case ParameterDirectionEnum.adParamReturnValue : SP.Direction = ParameterDirection.ReturnValue
            End Select
            If SP.Direction = ParameterDirection.Output AndAlso SP.Size = 0 AndAlso (Type = DataTypeEnum.adVarChar OrElse Type = DataTypeEnum.adVarWChar) Then SP.Size = 8000
            SP.Value = Field.ToDotNetValue(Value, Type)
            Return SP
        End Function
    End Class

End Namespace
