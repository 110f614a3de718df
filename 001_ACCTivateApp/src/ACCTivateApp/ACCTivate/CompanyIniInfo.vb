' CompanyIniInfo holds one company's settings: a description, sign-in and database values for an
' ACCTivate and a VELVATRA database, and a QB file value. Outside code reads them through
' ICompanyIniInfo, while code in the same assembly builds an instance with a Friend constructor
' and fills the rest through the Friend Set methods. A Datasource object is attached apart from
' the name strings, and the class never checks that the two agree.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
  Public Class CompanyIniInfo
    Implements ICompanyIniInfo
    ''' <summary>
    ''' Both constructors set m_CompanyID, and no setter changes it, so it stays fixed for the life
    ''' of the instance.
    ''' </summary>
    Private m_CompanyID As String
    Private m_CompanyDescription As String
    ''' <summary>
    ''' This is held apart from m_ACCTivateDatasourceName, and nothing here checks that the name
    ''' matches this object's DatasourceName; keeping them in step is up to the caller.
    ''' </summary>
    Private m_ACCTivateDatasource As Datasource
    Private m_ACCTivateDatasourceName As String
    Private m_ACCTivateDatabaseName As String
    Private m_ACCTivateDatabaseUserID As String
    Private m_ACCTivateDatabasePassword As String
    ''' <summary>
    ''' The VELVATRA group has no constructor parameters, so each of these stays Nothing until its
    ''' own setter runs.
    ''' </summary>
    Private m_VELVATRADatasource As Datasource
    Private m_VELVATRADatasourceName As String
    Private m_VELVATRADatabase As String
    Private m_VELVATRAPath As String
    Private m_VELVATRAUserID As String
    Private m_VELVATRAPassword As String
    Private m_QBFile As String

    ''' <summary>
    ''' Only the ID is set here; every other property returns Nothing until the matching Set method
    ''' is called.
    ''' </summary>
    Friend Sub New(ByVal CompanyID As String)
      m_CompanyID = CompanyID
    End Sub
    ''' <summary>
    ''' Both datasources, the VELVATRA values and QBFile are not set here and stay Nothing until their
    ''' setters run.
    ''' </summary>
    Friend Sub New(ByVal CompanyID As String, ByVal CompanyDescription As String,
                   ByVal ACCTivateDatasourceName As String,
                   ByVal ACCTivateDatabaseName As String,
                   ByVal ACCTivateDatabaseUserID As String,
                   ByVal ACCTivateDatabasePassword As String)

      m_CompanyID = CompanyID
      m_CompanyDescription = CompanyDescription
      m_ACCTivateDatasourceName = ACCTivateDatasourceName
      m_ACCTivateDatabaseName = ACCTivateDatabaseName
      m_ACCTivateDatabaseUserID = ACCTivateDatabaseUserID
      m_ACCTivateDatabasePassword = ACCTivateDatabasePassword
    End Sub

    Public ReadOnly Property ACCTivateDatabaseName As String Implements ICompanyIniInfo.ACCTivateDatabaseName
      Get
        Return m_ACCTivateDatabaseName
      End Get
    End Property
    Public ReadOnly Property ACCTivateDatabasePassword As String Implements ICompanyIniInfo.ACCTivateDatabasePassword
      Get
        Return m_ACCTivateDatabasePassword
      End Get
    End Property
    Public ReadOnly Property ACCTivateDatabaseUserID As String Implements ICompanyIniInfo.ACCTivateDatabaseUserID
      Get
        Return m_ACCTivateDatabaseUserID
      End Get
    End Property
    Public ReadOnly Property ACCTivateDatasource As Datasource
      Get
        Return m_ACCTivateDatasource
      End Get
    End Property
    ''' <summary>
    ''' This is an explicit, private interface implementation, so callers holding ICompanyIniInfo
    ''' see only IDatasource, while code using CompanyIniInfo directly gets the concrete Datasource
    ''' through the public property, along with its connection-string methods.
    ''' </summary>
    Private ReadOnly Property ICompanyIniInfo_ACCTivateDatasource As IDatasource Implements ICompanyIniInfo.ACCTivateDatasource
      Get
        Return m_ACCTivateDatasource
      End Get
    End Property
    Public ReadOnly Property ACCTivateDatasourceName As String Implements ICompanyIniInfo.ACCTivateDatasourceName
      Get
        Return m_ACCTivateDatasourceName
      End Get
    End Property
    Public ReadOnly Property CompanyDescription As String Implements ICompanyIniInfo.CompanyDescription
      Get
        Return m_CompanyDescription
      End Get
    End Property
    Public ReadOnly Property CompanyID As String Implements ICompanyIniInfo.CompanyID
      Get
        Return m_CompanyID
      End Get
    End Property
    Public ReadOnly Property VELVATRADatabase As String Implements ICompanyIniInfo.VELVATRADatabase
      Get
        Return m_VELVATRADatabase
      End Get
    End Property
    Public ReadOnly Property VELVATRADatasource As Datasource
      Get
        Return m_VELVATRADatasource
      End Get
    End Property
    ''' <summary>
    ''' Same split as ICompanyIniInfo_ACCTivateDatasource, here for the VELVATRA datasource.
    ''' </summary>
    Private ReadOnly Property ICompanyIniInfo_VELVATRADatasource As IDatasource Implements ICompanyIniInfo.VELVATRADatasource
      Get
        Return m_VELVATRADatasource
      End Get
    End Property
    Public ReadOnly Property VELVATRADatasourceName As String Implements ICompanyIniInfo.VELVATRADatasourceName
      Get
        Return m_VELVATRADatasourceName
      End Get
    End Property
    Public ReadOnly Property VELVATRAPassword As String Implements ICompanyIniInfo.VELVATRAPassword
      Get
        Return m_VELVATRAPassword
      End Get
    End Property
    Public ReadOnly Property VELVATRAPath As String Implements ICompanyIniInfo.VELVATRAPath
      Get
        Return m_VELVATRAPath
      End Get
    End Property
    Public ReadOnly Property VELVATRAUserID As String Implements ICompanyIniInfo.VELVATRAUserID
      Get
        Return m_VELVATRAUserID
      End Get
    End Property
    Public ReadOnly Property QBFile As String Implements ICompanyIniInfo.QBFile
      Get
        Return m_QBFile
      End Get
    End Property

    ''' <summary>
    ''' The setters are Friend, so only this assembly can change an instance after it is built. Each
    ''' one overwrites its field with no checks: Nothing is stored as given, and the last call wins.
    ''' </summary>
    Friend Sub SetCompanyDescription(ByVal Value As String)
      m_CompanyDescription = Value
    End Sub
    ''' <summary>
    ''' Datasource fields are ReadOnly, so changing a company's connection means passing a whole new
    ''' Datasource here rather than editing the old one.
    ''' </summary>
    Friend Sub SetACCTivateDatasource(ByVal Value As Datasource)
      m_ACCTivateDatasource = Value
    End Sub
    Friend Sub SetACCTivateDatasourceName(ByVal Value As String)
      m_ACCTivateDatasourceName = Value
    End Sub
    Friend Sub SetACCTivateDatabaseName(ByVal Value As String)
      m_ACCTivateDatabaseName = Value
    End Sub
    Friend Sub SetACCTivateDatabaseUserID(ByVal Value As String)
      m_ACCTivateDatabaseUserID = Value
    End Sub
    Friend Sub SetACCTivateDatabasePassword(ByVal Value As String)
      m_ACCTivateDatabasePassword = Value
    End Sub
    Friend Sub SetVELVATRADatasource(ByVal Value As Datasource)
      m_VELVATRADatasource = Value
    End Sub
    Friend Sub SetVELVATRADatasourceName(ByVal Value As String)
      m_VELVATRADatasourceName = Value
    End Sub
    Friend Sub SetVELVATRADatabase(ByVal Value As String)
      m_VELVATRADatabase = Value
    End Sub
    Friend Sub SetVELVATRAPath(ByVal Value As String)
      m_VELVATRAPath = Value
    End Sub
    Friend Sub SetVELVATRAUserID(ByVal Value As String)
      m_VELVATRAUserID = Value
    End Sub
    Friend Sub SetVELVATRAPassword(ByVal Value As String)
      m_VELVATRAPassword = Value
    End Sub
    Friend Sub SetQBFile(ByVal Value As String)
      m_QBFile = Value
    End Sub

  End Class
End Namespace
