' Stand-in for the ADODB COM library: Connection and Errors. It opens a System.Data.SqlClient
' connection to the database that the OLE DB connection string names.
Imports System.Data.SqlClient

Namespace ADODB

    ''' <summary>
    ''' Whatever Provider the connection string names, this stub always connects to SQL Server
    ''' through SqlClient, whereas ADO loads the named OLE DB provider.
    ''' </summary>
    Public Class Connection
        Friend SqlConnection As SqlConnection
        ''' <summary>True when the string names Provider=MSDataShape, so SHAPE commands are taken.</summary>
        Friend IsShape As Boolean
        Private m_Errors As New Errors

        Public Property ConnectionString As String = ""
        Public Property CommandTimeout As Integer = 30
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer

        Public ReadOnly Property State As Integer
            Get
                If SqlConnection IsNot Nothing AndAlso SqlConnection.State <> ConnectionState.Closed Then Return ObjectStateEnum.adStateOpen
                Return ObjectStateEnum.adStateClosed
            End Get
        End Property

        Public ReadOnly Property Errors As Errors
            Get
                Return m_Errors
            End Get
        End Property

        ''' <summary>
        ''' Options is never read in this stub, so adAsyncConnect has no effect, unlike ADO, which
        ''' opens asynchronously when given it.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim Builder As New SqlConnectionStringBuilder
            IsShape = False
            For Each Part As String In Me.ConnectionString.Split(";"c)
                Dim i As Integer = Part.IndexOf("="c)
                If i <= 0 Then Continue For
                Dim Key As String = Part.Substring(0, i).Trim.ToLowerInvariant
                Dim Value As String = Part.Substring(i + 1).Trim
                Select Case Key
                    Case "provider"
                        If Value.StartsWith("MSDataShape", StringComparison.OrdinalIgnoreCase) Then IsShape = True
                    Case "data source", "server", "address", "addr"
                        Builder.DataSource = Value
                    Case "initial catalog", "database"
                        Builder.InitialCatalog = Value
                    Case "user id", "uid"
                        Builder.UserID = Value
                    Case "password", "pwd"
                        Builder.Password = Value
                    Case "integrated security", "trusted_connection"
                        Builder.IntegratedSecurity = Value.Equals("SSPI", StringComparison.OrdinalIgnoreCase) OrElse Value.Equals("yes", StringComparison.OrdinalIgnoreCase) OrElse Value.Equals("true", StringComparison.OrdinalIgnoreCase)
                    Case "connect timeout", "connection timeout", "timeout"
                        Builder.ConnectTimeout = CInt(Value)
                    Case "application name", "app"
                        Builder.ApplicationName = Value
                    Case "workstation id", "wsid"
                        Builder.WorkstationID = Value
                    Case "ole db services"
                        ' -2 turns OLE DB session pooling off.
                        If Value = "-2" Then Builder.Pooling = False
                End Select
            Next
            If UserID <> "" Then Builder.UserID = UserID
            If Password <> "" Then Builder.Password = Password
            SqlConnection = New SqlConnection(Builder.ConnectionString)
            Try
                SqlConnection.Open()
            Catch ex As SqlException
                ' Only a failed Open fills Errors in this stub; ADO also fills it when a command
                ' run on the connection fails.
                m_Errors.Add(ex)
                Throw
            End Try
        End Sub

        Public Sub Close()
            If SqlConnection IsNot Nothing Then SqlConnection.Close()
        End Sub

        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            Dim Cmd As New Command
            Cmd.ActiveConnection = Me
            Cmd.CommandText = CommandText
            Cmd.CommandTimeout = CommandTimeout
            Return Cmd.Execute(RecordsAffected, , Options)
        End Function
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class

    Public Class [Error]
        Public Property Number As Integer
        Public Property Description As String
        Public Property Source As String
        Public Property NativeError As Integer
        Public Property SQLState As String
    End Class

    Public Class Errors
        Implements IEnumerable
        Private m_List As New List(Of [Error])

        Friend Sub Add(ByVal ex As SqlException)
            m_List.Clear()
            For Each E As SqlError In ex.Errors
                ' Number here is SQL Server's own error number and SQLState is the SqlError state
                ' byte as text, whereas ADO gives an HRESULT as Number and a five-character
                ' SQLSTATE.
                m_List.Add(New [Error] With {.Number = E.Number, .NativeError = E.Number, .Description = E.Message, .Source = E.Source, .SQLState = CStr(E.State)})
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As [Error]
            Get
                Return m_List(CInt(Index))
            End Get
        End Property

        Public Sub Clear()
            m_List.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator
        End Function
    End Class

End Namespace

Namespace ADODB

    ''' <summary>Dynamic properties of a recordset; "Unique Table" names the table that changes go to.</summary>
    Public Class Properties
        Private ReadOnly m_Items As New Dictionary(Of String, [Property])(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal Index As Object) As [Property]
            Get
                Dim P As [Property] = Nothing
                ' An unknown name silently adds a new property in this stub, unlike ADO, which
                ' raises "Item cannot be found" for a dynamic property the provider does not have.
                If Not m_Items.TryGetValue(CStr(Index), P) Then
                    P = New [Property] With {.Name = CStr(Index)}
                    m_Items.Add(P.Name, P)
                End If
                Return P
            End Get
        End Property
    End Class

    Public Class [Property]
        Public Property Name As String
        Public Property Value As Object
    End Class

End Namespace
