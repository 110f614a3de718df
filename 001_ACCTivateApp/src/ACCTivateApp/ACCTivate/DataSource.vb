' Datasource holds one database server's sign-in details and builds connection strings from them
' for ADODB and for ADO.NET. Every field is set once in the Friend constructor, so an instance
' never changes after it is made. The database name is passed in on each call, so one instance can
' serve any catalog on that server. Path, prefix and product are only stored and returned, and
' ProviderName is read only by the ADODB builder.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
  Public Class Datasource
    Implements IDatasource

    ''' <summary>
    ''' ReadOnly fields can be assigned only in the constructor, which keeps every connection string
    ''' built from one instance consistent.
    ''' </summary>
    Private ReadOnly m_DatasourceName As String
    Private ReadOnly m_DatabaseProduct As String
    Private ReadOnly m_DatabaseServer As String
    Private ReadOnly m_DatabaseUserID As String
    Private ReadOnly m_DatabasePassword As String
    Private ReadOnly m_DatabasePath As String
    Private ReadOnly m_DatabasePrefix As String
    ''' <summary>
    ''' Only ProviderName has no property; GetConnectionStringADODB is its only reader.
    ''' </summary>
    Private ReadOnly m_ProviderName As String

    Friend Sub New(ByVal DatasourceName As String,
                   ByVal DatabaseProduct As String,
                   ByVal DatabaseServer As String,
                   ByVal DatabaseUserID As String,
                   ByVal DatabasePassword As String,
                   ByVal DatabasePath As String,
                   ByVal DatabasePrefix As String,
                   ByVal ProviderName As String
                  )
      m_DatasourceName = DatasourceName
      m_DatabaseProduct = DatabaseProduct
      m_DatabaseServer = DatabaseServer
      m_DatabaseUserID = DatabaseUserID
      m_DatabasePassword = DatabasePassword
      m_DatabasePath = DatabasePath
      m_DatabasePrefix = DatabasePrefix
      m_ProviderName = ProviderName
    End Sub

    ''' <summary>
    ''' For example, ProviderName P, server SRV1, database Acct, user u1 with password p1, and
    ''' pooling off give Provider=MSDataShape;Data Provider=P;Data Source=SRV1;Initial
    ''' Catalog=Acct;uid=u1;pwd=p1;OLE DB Services=-2.
    ''' </summary>
    Public Function GetConnectionStringADODB(ByVal Database As String,
                                             ByVal ConnectionPooling As Boolean
                                            ) As String
      ' ProviderName is sent as Data Provider, the provider that MSDataShape wraps. An empty or
      ' Nothing user ID gives Windows sign-in; otherwise uid and pwd are sent. With pooling off,
      ' OLE DB Services=-2 is appended; with pooling on, nothing is added.
      Return "Provider=MSDataShape;Data Provider=" & m_ProviderName & ";Data Source=" & DatabaseServer & ";Initial Catalog=" & Database & ";" &
                           If(DatabaseUserID = "",
                              "Trusted_Connection=yes",
                              "uid=" & DatabaseUserID & ";pwd=" & DatabasePassword) &
                           If(ConnectionPooling, "", ";OLE DB Services=-2")
    End Function

    ''' <summary>
    ''' With user u1, password p1 and pooling off, the same server and database give Data
    ''' Source=SRV1;Initial Catalog=Acct;uid=u1;pwd=p1;Pooling=false;Application Name=Acctivate
    ''' (.NET). Unlike the ADODB string, no provider is named.
    ''' </summary>
    Public Function GetConnectionStringADODotNet(ByVal Database As String,
                                                 ByVal ConnectionPooling As Boolean
                                               ) As String
      ' Uses the same sign-in rule as the ADODB string, but always states Pooling. For example,
      ' server SRV1, database Acct, no user and pooling on give Data Source=SRV1;Initial
      ' Catalog=Acct;Trusted_Connection=yes;Pooling=true;Application
      ' Name=Acctivate (.NET).
      Return "Data Source=" & DatabaseServer & ";Initial Catalog=" & Database & ";" &
             If(DatabaseUserID = "",
                "Trusted_Connection=yes",
                "uid=" & DatabaseUserID & ";pwd=" & DatabasePassword) &
             ";Pooling=" & If(ConnectionPooling = True, "true", "false") &
             ";Application Name=Acctivate (.NET)"
    End Function

    Public ReadOnly Property DatasourceName As String Implements IDatasource.DatasourceName
      Get
        Return m_DatasourceName
      End Get
    End Property
    Public ReadOnly Property DatabaseProduct As String Implements IDatasource.DatabaseProduct
      Get
        Return m_DatabaseProduct
      End Get
    End Property
    Public ReadOnly Property DatabaseServer As String Implements IDatasource.DatabaseServer
      Get
        Return m_DatabaseServer
      End Get
    End Property
    Public ReadOnly Property DatabaseUserID As String Implements IDatasource.DatabaseUserID
      Get
        Return m_DatabaseUserID
      End Get
    End Property
    Public ReadOnly Property DatabasePassword As String Implements IDatasource.DatabasePassword
      Get
        Return m_DatabasePassword
      End Get
    End Property
    ''' <summary>
    ''' Neither DatabasePath nor DatabasePrefix is used by either connection-string builder.
    ''' </summary>
    Public ReadOnly Property DatabasePath As String Implements IDatasource.DatabasePath
      Get
        Return m_DatabasePath
      End Get
    End Property
    Public ReadOnly Property DatabasePrefix As String Implements IDatasource.DatabasePrefix
      Get
        Return m_DatabasePrefix
      End Get
    End Property
  End Class
End Namespace
