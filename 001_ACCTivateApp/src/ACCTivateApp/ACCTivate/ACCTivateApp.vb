' Holds the server, database, credentials and three prebuilt connection strings for one company,
' and builds on them the calls the rest of the program uses to reach that company's SQL Server
' database. Each query method here opens its own connection from the stored strings and closes or
' disposes it before returning. ADO.NET is used for options, permissions, numbering and version
' queries, and classic ADODB is used for disconnected recordsets. Option reads all funnel into one
' core GetSystemOption. OpenCompany and OpenConnections hand this object on to Company and
' Connections, and DbStatistics carries the edition and size figures read from the server.
Imports ACCTivateApp
Imports ACCTivateApp.Common
Imports ACCTivateApp.Company

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' Immutable in practice: every m_ field is assigned only in the constructor, so one instance
    ''' can be shared by Company, Connections and any caller without its connection data changing
    ''' underneath them.
    ''' </summary>
    Public Class CompanyConnectionInformation
        Implements ACCTivateAppInterfaces.ICompanyConnectionInformation

        Private m_CompanyIniInfo As CompanyIniInfo

        Private m_Application As Application

        Private m_ServerName As String
        Private m_Database As String
        Private m_UserID As String
        Private m_Password As String
        Private m_Trusted As Boolean
        Private m_ConnectionStringADODotNet As String
        Private m_ConnectionStringADODB As String
        Private m_ConnectionStringADODBNoShape As String

        Public Const ADOCOMMANDTIMEOUT_REG As Integer = 180
        Public Const ADOCOMMANDTIMEOUT_LONG As Integer = 300

        ''' <summary>
        ''' Friend, so instances are created only inside this assembly; the caller is expected to
        ''' pass connection strings already built for the server, database and credentials given
        ''' alongside them.
        ''' </summary>
        Friend Sub New( _
            ByVal CompanyIniInfo As CompanyIniInfo, _
            ByVal Application As Application, _
            ByVal ServerName As String, _
            ByVal Database As String, _
            ByVal UserID As String, _
            ByVal Password As String, _
            ByVal Trusted As Boolean, _
            ByVal ConnectionStringADODotNet As String, _
            ByVal ConnectionStringADODB As String, _
            ByVal ConnectionStringADODBNoShape As String, _
            ByVal ConnectionStringCYMAADODB As String, _
            ByVal ConnectionStringCYMAGLADODotNet As String, _
            ByVal ConnectionStringCYMAADODotNet As String, _
            ByVal VELVATRADataPath As String)

            ' The VELVATRA arguments are accepted but not kept.
            MyBase.New()

            m_CompanyIniInfo = CompanyIniInfo
            m_Application = Application
            m_ServerName = ServerName
            m_Database = Database
            m_UserID = UserID
            m_Password = Password
            m_Trusted = Trusted
            m_ConnectionStringADODotNet = ConnectionStringADODotNet
            m_ConnectionStringADODB = ConnectionStringADODB
            m_ConnectionStringADODBNoShape = ConnectionStringADODBNoShape

        End Sub

#Region "Public Methods"

        ''' <summary>
        ''' Each call builds a new Company bound to this connection information; nothing is cached,
        ''' so two calls give two separate Company objects.
        ''' </summary>
        Public Function OpenCompany() As Company
            Return New Company(Me)
        End Function

        ''' <summary>
        ''' Explicit interface implementation that routes ICompanyConnectionInformation.OpenCompany
        ''' to the public OpenCompany, so both paths produce the same kind of object.
        ''' </summary>
        Function OpenCompany_ACCTivateApp_ACCTivateAppInterfaces_ICompanyConnectionInformation() As ACCTivateAppInterfaces.ICompany Implements ACCTivateAppInterfaces.ICompanyConnectionInformation.OpenCompany
            Return Me.OpenCompany()
        End Function

#End Region

#Region "Public Properites"

        Public ReadOnly Property ServerName() As String
            Get
                Return m_ServerName
            End Get
        End Property

        Public ReadOnly Property Database() As String
            Get
                Return m_Database
            End Get
        End Property

        Public ReadOnly Property UserID() As String
            Get
                Return m_UserID
            End Get
        End Property

        Public ReadOnly Property Password() As String
            Get
                Return m_Password
            End Get
        End Property

        Public ReadOnly Property Trusted() As Boolean
            Get
                Return m_Trusted
            End Get
        End Property

        Public ReadOnly Property ConnectionStringADODotNet() As String
            Get
                Return m_ConnectionStringADODotNet
            End Get
        End Property

        Public ReadOnly Property ConnectionStringADODB() As String
            Get
                Return m_ConnectionStringADODB
            End Get
        End Property

        ''' <summary>
        ''' Returns the same string as the ConnectionStringADODB property; both read the one stored
        ''' field.
        ''' </summary>
        Public Function GetACCTConnectionStringADODB() As String
            Return m_ConnectionStringADODB
        End Function

        Public Function GetACCTConnectionStringADODBNoShape() As String
            Return m_ConnectionStringADODBNoShape
        End Function

        Public Function GetACCTConnectionStringADODotNet() As String
            Return m_ConnectionStringADODotNet
        End Function

        ''' <summary>
        ''' Returns an open ADODB connection that the caller owns and must close;
        ''' OpenConnectionADODB in Common does the opening.
        ''' </summary>
        <CLSCompliant(False)> _
        Public Function OpenDBConnectionADODB() As ADODB.Connection
            Return Common.OpenConnectionADODB(m_ConnectionStringADODB)
        End Function
        ''' <summary>
        ''' Same as OpenDBConnectionADODB but built from the no-shape connection string.
        ''' </summary>
        <CLSCompliant(False)> _
        Public Function OpenDBConnectionADODBNoShape() As ADODB.Connection
            Return Common.OpenConnectionADODB(m_ConnectionStringADODBNoShape)
        End Function

        'Legacy
        Public Function GetVELVATRAConnectionStringADODB() As String
            Return Nothing
        End Function

        'Legacy
        Public Function GetCYMAGLConnectionStringADODotNet() As String
            Return Nothing
        End Function

        'legacy
        Public ReadOnly Property VELVATRADataPath() As String
            Get
                Return ""
            End Get
        End Property

#End Region

        'Legacy
        Public Function OpenDBConnectionADODotNet(Optional ByVal ConnectionTimeout As Integer = 15) As System.Data.SqlClient.SqlConnection
            ' The connection timeout defaults to 15 and is passed with the ADO.NET string to
            ' Common; the returned SqlConnection is open and belongs to the caller, which is why
            ' the methods below wrap it in Using.
            Return Common.OpenConnectionADODotNet(Me.GetACCTConnectionStringADODotNet, ConnectionTimeout)
        End Function

        ''' <summary>
        ''' Opens a fresh ADODB connection, lets Application.ReturnRS run the SQL text with a
        ''' static, client-side, read-only cursor, then closes the connection in Finally. The
        ''' client-side static cursor is what keeps the returned rows readable after the close.
        ''' </summary>
        <CLSCompliant(False)> _
        Public Function ReturnDisconnectedReadonlyRS(ByVal Sql As String) As ADODB.Recordset
            Dim cn As ADODB.Connection

            cn = OpenDBConnectionADODB()
            Try
                Return m_Application.ReturnRS(cn, Sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
            Finally
                cn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Same flow as the SQL-text overload, but runs a prepared ADODB.Command; the connection is
        ''' still closed in Finally whether or not ReturnRS throws.
        ''' </summary>
        <CLSCompliant(False)> _
        Public Function ReturnDisconnectedReadonlyRS(ByVal Cmd As ADODB.Command) As ADODB.Recordset
            Dim cn As ADODB.Connection

            cn = OpenDBConnectionADODB()
            Try
                Return m_Application.ReturnRS(cn, Cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
            Finally
                cn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Thin wrapper over GetSystemOption: with ReturnBoolean the default for a missing option
        ''' is False, otherwise it is Nothing.
        ''' </summary>
        Public Function GetOption(ByVal OptionGroup As String, ByVal OptionName As String, Optional ByVal ReturnBoolean As Boolean = False) As Object
            If ReturnBoolean Then
                Return GetSystemOption(OptionGroup, OptionName, False, True)
            Else
                Return GetSystemOption(OptionGroup, OptionName, Nothing, False)
            End If
        End Function

        ''' <summary>
        ''' Returns the whole tbSystemOption table as a DataSet table named "Options"; the Using
        ''' disposes the Connections object even though the Return is inside it.
        ''' </summary>
        Public Function GetAllOptions() As System.Data.DataSet
            Dim Sql As String

            Using cts As Connections = OpenConnections()
                Sql = "SELECT * FROM [tbSystemOption]"
                Return cts.ReturnDataSet(Sql, "Options", False)
            End Using
        End Function

        ''' <summary>
        ''' Core option reader. ExecuteScalar yields Nothing when no row matches and DBNull when the
        ''' stored Value is NULL, and both cases return DefaultValue. For booleans, "true"/"false"
        ''' in any case go through CBool, and anything else goes through Val. For example "1" gives
        ''' True, "0" or "abc" gives False, and "12x" gives True because Val reads the leading 12.
        ''' </summary>
        Public Function GetSystemOption(ByVal OptionGroup As String, ByVal OptionName As String, ByVal DefaultValue As Object, ByVal ReturnBoolean As Boolean) As Object
            Dim Value As Object

            Using cn As System.Data.SqlClient.SqlConnection = OpenDBConnectionADODotNet()
                ' Parameters are declared as VarChar(50), so group and option names are sent with
                ' that size.
                Using cmd As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand("SELECT Value FROM tbSystemOption WHERE OptionGroup=@OptionGroup AND [Option]=@Option", cn)
                    cmd.Parameters.Add("@OptionGroup", SqlDbType.VarChar, 50)
                    cmd.Parameters.Add("@Option", SqlDbType.VarChar, 50)
                    cmd.Parameters("@OptionGroup").Value = OptionGroup
                    cmd.Parameters("@Option").Value = OptionName

                    Value = cmd.ExecuteScalar
                End Using
            End Using

            If IsDBNull(Value) Or IsNothing(Value) Then
                Return DefaultValue
            Else
                If ReturnBoolean Then
                    Dim StringValue As String = CStr(Value)
                    If StrComp(StringValue, "true", vbTextCompare) = 0 OrElse StrComp(StringValue, "false", vbTextCompare) = 0 Then
                        Return CBool(Value)
                    Else
                        Return Val(Value) <> 0
                    End If
                Else
                    Return Value
                End If
            End If
        End Function

        ''' <summary>
        ''' DBNull.Value is used as the default so a missing row and a NULL value can both be told
        ''' apart from a real value. In those cases the method returns False and leaves OptionValue
        ''' as the caller passed it.
        ''' </summary>
        Public Function GetSystemOption(ByVal OptionGroup As String, ByVal OptionName As String, ByRef OptionValue As String) As Boolean
            Dim Value As Object

            Value = GetSystemOption(OptionGroup, OptionName, DBNull.Value, False)
            If IsDBNull(Value) Then
                Return False
            Else
                OptionValue = CStr(Value)
                Return True
            End If
        End Function

        ''' <summary>
        ''' Insert-or-update in a single SQL batch. If no row exists for the group and option, one
        ''' is inserted; otherwise the existing row's Value is overwritten, so repeated calls do not
        ''' add duplicate rows.
        ''' </summary>
        Public Sub SetOption(ByVal OptionGroup As String, ByVal OptionName As String, ByVal Value As String)

            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmd.CommandText = "If Not Exists(Select * From [tbSystemOption] Where OptionGroup = @OptionGroup And [Option] = @Option) Insert Into [tbSystemOption] (OptionGroup, [Option], Value) Values (@OptionGroup, @Option, @Value) Else Update [tbSystemOption] Set Value = @Value Where OptionGroup = @OptionGroup And [Option] = @Option"
            cmd.Parameters.Add("@OptionGroup", System.Data.SqlDbType.VarChar).Value = OptionGroup
            cmd.Parameters.Add("@Option", System.Data.SqlDbType.VarChar).Value = OptionName
            ' The value passes through Common.IfNull before it is bound to @Value.
            cmd.Parameters.Add("@Value", System.Data.SqlDbType.VarChar).Value = (Common.IfNull(Value, "", Nothing))

            ' The connection is opened only after the command is fully built and is disposed right
            ' after the single ExecuteNonQuery.
            Using objConnection As SqlClient.SqlConnection = Me.OpenDBConnectionADODotNet
                cmd.Connection = objConnection
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Lists users from tbAccess as UserID and UserName, sorted by ID, in a table named
        ''' "UserList".
        ''' </summary>
        Public Function GetUserList() As System.Data.DataSet
            Dim Sql As String

            Using cts As Connections = OpenConnections()
                Sql = "SELECT ID AS UserID, Name AS UserName FROM tbAccess ORDER BY ID"

                Return cts.ReturnDataSet(Sql, "UserList", False)
            End Using
        End Function

        ''' <summary>
        ''' Looks up one permission for a user by joining tbAccess to tbAccessPermission on
        ''' GUIDAccess. Only the first matching row is read.
        ''' </summary>
        Public Function GetAccessPermission(ByVal UserID As String, ByVal PermissionGroup As String, ByVal Permission As String) As Common.AccessPermissionType
            Using cn As SqlClient.SqlConnection = Me.OpenDBConnectionADODotNet
                Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
                    ' COALESCE turns a NULL Option into an empty string, so the String cast below
                    ' does not fail on DBNull.
                    cmd.CommandText = "SELECT " & _
                                      "a.ID," & _
                                      "p.PermissionGroup," & _
                                      "p.Permission," & _
                                      "COALESCE(p.[Option],'') AS [Option] " & _
                                      "FROM tbAccess AS a INNER JOIN " & _
                                      "tbAccessPermission AS p ON a.GUIDAccess=p.GUIDAccess WHERE " & _
                                      "a.ID = @ID And " & _
                                      "p.PermissionGroup = @PermissionGroup And " & _
                                      "p.Permission = @Permission"
                    cmd.Connection = cn
                    cmd.Parameters.Add("@ID", SqlDbType.VarChar).Value = UserID
                    cmd.Parameters.Add("@PermissionGroup", SqlDbType.VarChar).Value = PermissionGroup
                    cmd.Parameters.Add("@Permission", SqlDbType.VarChar).Value = Permission
                    Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader(CommandBehavior.SingleRow)
                        If rdr.Read Then
                            ' Lower-cased before matching, so "Y" and "y" both mean allow. An
                            ' empty or unrecognised code falls through to NoPermission, the same
                            ' result as when no row is found.
                            Select Case CType(rdr("Option"), String).ToLowerInvariant
                                Case "y"
                                    Return Common.AccessPermissionType.AllowPermission
                                Case "v"
                                    Return Common.AccessPermissionType.ReadOnlyPermission
                                Case "m"
                                    Return Common.AccessPermissionType.ModifyPermission
                            End Select
                        End If
                        Return Common.AccessPermissionType.NoPermission
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Opens a connection and hands it to Common.GetNextNumber together with the table and
        ''' column names, passing Nothing as the second argument. The connection is disposed once
        ''' the number is returned.
        ''' </summary>
        Public Function GetNextNumber(ByVal TableName As String, ByVal ColumnName As String) As Integer
            Using cn As SqlClient.SqlConnection = Me.OpenDBConnectionADODotNet
                Return Common.GetNextNumber(cn, Nothing, TableName, ColumnName)
            End Using
        End Function

        ''' <summary>
        ''' String-returning variant keyed by a number type instead of a table and column; it also
        ''' passes True to Common.GetNextNumber.
        ''' </summary>
        Public Function GetNextNumber(ByVal NumberType As String) As String
            Using cn As SqlClient.SqlConnection = Me.OpenDBConnectionADODotNet
                Return Common.GetNextNumber(cn, Nothing, NumberType, True)
            End Using
        End Function

#Region "Companyinfo functions"
        Public ReadOnly Property CompanyIniInfo As CompanyIniInfo
            Get
                Return m_CompanyIniInfo
            End Get
        End Property

        ''' <summary>
        ''' Explicit interface form of CompanyIniInfo; it returns the same stored object typed as
        ''' ICompanyIniInfo.
        ''' </summary>
        ReadOnly Property CompanyIniInfo_ACCTivateApp_ACCTivateAppInterfaces_ICompanyConnectionInformation() As ACCTivateAppInterfaces.ICompanyIniInfo Implements ACCTivateAppInterfaces.ICompanyConnectionInformation.CompanyIniInfo
            Get
                Return m_CompanyIniInfo
            End Get
        End Property
#End Region

#Region "DbVersion"
        Public Function GetTemplateVersion() As String
            ' The template version is read from the application's configured path, not from this
            ' company's database.
            Return DBVerify.GetTemplateVersion(Me.Application.Configuration.GetACCTivatePath)
        End Function
#End Region

#Region "SQL Version"
        Public Function GetSQLVersion() As String
            Dim Cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim SQLVersion As String
            Using cn As SqlClient.SqlConnection = Me.OpenDBConnectionADODotNet
                Cmd.CommandText = "SELECT @@VERSION"
                Cmd.Connection = cn
                SQLVersion = Cmd.ExecuteScalar.ToString
            End Using
            Return Replace(SQLVersion, vbLf, vbCrLf)
        End Function
#End Region

        ''' <summary>
        ''' Reads the newest row of [~Version], the one with the highest RecordID. Any exception,
        ''' such as the table not existing, is caught and leaves dt empty, so the caller gets ""
        ''' rather than an error.
        ''' </summary>
        Public Function GetDbVersion() As String
            Dim dt As DataTable = New DataTable
            Try
                Using cn As SqlClient.SqlConnection = Me.OpenDBConnectionADODotNet
                    Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT TOP 1 CurrentVersion FROM [~Version] ORDER BY RecordID DESC", cn)
                        dt = Common.ReturnDataTable(cmd, "~Version", False)
                    End Using
                End Using
            Catch ex As Exception
            End Try

            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                Return dt.Rows(0).Field(Of String)("CurrentVersion")
            Else
                Return ""
            End If
        End Function

#Region "DbStatistics"
        ''' <summary>
        ''' Reads three figures in one query: whether the engine edition is 4, which is mapped to
        ''' IsExpress; the product version string; and the summed size of the database files in the
        ''' page units sys.database_files reports. Returns Nothing if no row comes back.
        ''' </summary>
        Public Function GetDbStatistics() As DbStatistics
            Dim dt As System.Data.DataRow

            Using cts As Connections = OpenConnections()
                Dim d As New DbStatistics
                dt = cts.ReturnDataRow("SELECT " _
                              & "CAST(CASE SERVERPROPERTY ('EngineEdition') WHEN 4 THEN 1 ELSE 0 END AS bit) AS IsExpress, " _
                              & "SERVERPROPERTY ('productversion') AS [Version], " _
                              & "(SELECT SUM([size]) FROM sys.database_files) AS PageCount", _
                              "DbStatistics")

                If Not dt Is Nothing Then
                    d.IsExpress = dt.Field(Of Boolean)("IsExpress")
                    d.Version = dt.Field(Of String)("Version")
                    d.PageCount = dt.Field(Of Integer)("PageCount")
                    ' The cap depends on the version prefix. For example, "10.00.5500.0" matches
                    ' "10.00" and gets 524288, while "10.50.1600.1" matches neither prefix and
                    ' gets 1310720. Non-Express servers get -1, so callers must treat a negative
                    ' MaxPages as having no cap.
                    If d.IsExpress Then
                        If Left(d.Version, 4) = "9.00" Or Left(d.Version, 5) = "10.00" Then
                            d.MaxPages = 524288
                        Else
                            d.MaxPages = 1310720
                        End If
                    Else
                        d.MaxPages = -1
                    End If
                    Return d
                End If
            End Using
            Return Nothing
        End Function

        ''' <summary>
        ''' Exposes GetDbStatistics through the interface typed as IDbStatistics; it returns Nothing
        ''' when the public method does.
        ''' </summary>
        Function GetDbStatistics_ACCTivateApp_ACCTivateAppInterfaces_ICompanyConnectionInformation() As ACCTivateAppInterfaces.IDbStatistics Implements ACCTivateAppInterfaces.ICompanyConnectionInformation.GetDbStatistics
            Return Me.GetDbStatistics()
        End Function

        ''' <summary>
        ''' Each call creates a new Connections bound to this object with the given timeout (default
        ''' 15); callers here wrap it in Using so it is disposed after use.
        ''' </summary>
        Public Function OpenConnections(Optional ByVal ConnectionTimeout As Integer = 15) As Connections
            Return New Connections(Me, ConnectionTimeout)
        End Function


        Public ReadOnly Property Application() As Application
            Get
                Return Me.m_Application
            End Get
        End Property

#End Region

    End Class


    ''' <summary>
    ''' Plain carrier filled by GetDbStatistics. The public fields are writable, and the interface
    ''' properties below are read-only views of those same fields.
    ''' </summary>
    Public Class DbStatistics
        Implements ACCTivateAppInterfaces.IDbStatistics

        Public IsExpress As Boolean
        Public Version As String
        Public PageCount As Integer
        ''' <summary>
        ''' Set to -1 for non-Express servers; otherwise it holds the page cap chosen from the
        ''' version prefix.
        ''' </summary>
        Public MaxPages As Integer

        ReadOnly Property IsExpress_IDbStatistics() As Boolean Implements ACCTivateAppInterfaces.IDbStatistics.IsExpress
            Get
                Return Me.IsExpress
            End Get
        End Property

        ReadOnly Property MaxPages_IDbStatistics() As Integer Implements ACCTivateAppInterfaces.IDbStatistics.MaxPages
            Get
                Return Me.MaxPages
            End Get
        End Property

        ReadOnly Property PageCount_IDbStatistics() As Integer Implements ACCTivateAppInterfaces.IDbStatistics.PageCount
            Get
                Return Me.PageCount
            End Get
        End Property

        ReadOnly Property Version_IDbStatistics() As String Implements ACCTivateAppInterfaces.IDbStatistics.Version
            Get
                Return Me.Version
            End Get
        End Property
    End Class

End Namespace
