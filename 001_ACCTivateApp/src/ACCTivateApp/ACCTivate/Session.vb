' Pairs a User with the Connections used for its work and exposes both to .NET callers and,
' through COM, to clients that create it by its ProgId. Company, Application and the connection
' settings are all read from the User. Connections is either handed in or opened from the user's
' CompanyConnectionInformation. Close and Dispose close those Connections, which also rolls back
' any transaction still open on them. SetSQLContext tags the SQL Server session of the ADO.NET
' connection.
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
  ''' <summary>
  ''' ClassInterfaceType.None gives COM clients no generated class interface, only the interfaces
  ''' implemented here. The fixed Guid keeps the COM class identity the same from build to build.
  ''' </summary>
  <ComVisible(True)> _
  <ClassInterface(ClassInterfaceType.None)> _
  <Guid("449C1699-E6EC-3919-9290-46A53847D886")> _
  <ProgId("ACCTivateApp.ACCTivate.Session")> _
  Public Class Session
    Implements IDisposable, ACCTivateApp.ACCTivateAppInterfaces.ISession

    Private m_User As User
    Private m_Connections As Connections

#Region "Connection Lifetime..."
    ''' <summary>
    ''' Close closes these Connections too, even though this Session did not open them.
    ''' </summary>
    Friend Sub New(ByVal User As User, ByVal Connections As Connections)
      m_User = User
      m_Connections = Connections
    End Sub

    Friend Sub New(ByVal User As User)
      ' Uses a connection timeout of 15 when none is given.
      Me.New(User, 15)
    End Sub

    Friend Sub New(ByVal User As User, ByVal ConnectionTimeout As Integer)
      m_User = User
      ' Opens its own Connections, which the Session then owns and closes.
      m_Connections = User.CompanyConnectionInformation.OpenConnections(ConnectionTimeout)
    End Sub
#End Region

    Public ReadOnly Property User() As User
      Get
        Return m_User
      End Get
    End Property

    Public ReadOnly Property Company() As Company
      Get
        Return m_User.Company
      End Get
    End Property

    Public ReadOnly Property Application() As Application
      Get
        Return Me.CompanyConnectionInformation.Application
      End Get
    End Property

    Public ReadOnly Property CompanyConnectionInformation() As CompanyConnectionInformation
      Get
        Return m_User.CompanyConnectionInformation
      End Get
    End Property

    Public ReadOnly Property CompanyIniInfo() As CompanyIniInfo
      Get
        Return m_User.CompanyIniInfo
      End Get
    End Property

    Public ReadOnly Property Connections() As Connections
      Get
        Return m_Connections
      End Get
    End Property

    Public Sub Close()
      m_Connections.Close()
    End Sub


#Region "Interface Handling..."

    Private ReadOnly Property User_IUser() As ACCTivateAppInterfaces.IUser Implements ACCTivateAppInterfaces.ISession.User
      Get
        Return Me.User
      End Get
    End Property

    Private ReadOnly Property Company_ICompany() As ACCTivateAppInterfaces.ICompany Implements ACCTivateAppInterfaces.ISession.Company
      Get
        Return Me.Company
      End Get
    End Property

    Private ReadOnly Property Application_IApplication() As ACCTivateAppInterfaces.IApplication Implements ACCTivateAppInterfaces.ISession.Application
      Get
        Return Me.Application
      End Get
    End Property

    Private ReadOnly Property CompanyConnectionInformation_CompanyConnectionInformation() As ACCTivateAppInterfaces.ICompanyConnectionInformation Implements ACCTivateAppInterfaces.ISession.CompanyConnectionInformation
      Get
        Return Me.CompanyConnectionInformation
      End Get
    End Property

    Private ReadOnly Property Connections_IConnections() As ACCTivateAppInterfaces.IConnections Implements ACCTivateAppInterfaces.ISession.Connections
      Get
        Return Me.Connections
      End Get
    End Property

#End Region

    Public Sub SetSQLContext(ByVal Context As Byte())

      ' Runs on the ADO.NET connection, inside the current transaction if one is open.
      ' CONTEXT_INFO belongs to that SQL session only, so the separately opened ADODB connections
      ' do not see it.
      Dim u_Cmd As New SqlClient.SqlCommand("SET CONTEXT_INFO @ci", Me.m_Connections.ConnectionADODotNet, Me.m_Connections.TransactionADODotNet)
      ' The parameter is sized at 128 bytes, the most CONTEXT_INFO holds; a longer array is cut to
      ' that length when sent.
      u_Cmd.Parameters.Add("@ci", SqlDbType.VarBinary, 128).Value = Context
      u_Cmd.ExecuteNonQuery()


    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          Me.Close()
        End If
      End If
      Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

  End Class
End Namespace
