' Represents one authenticated user of a company. The constructors check a logon name and
' password, or an access GUID, against the application. Initialize then stores the identity,
' optionally allocates a user license and starts a background post of trading partners, and loads
' the user's permissions and options into sorted in-memory views. Permission and option lookups
' read those cached views afterwards, while SetOption writes to the database first and then
' updates the cache under a lock. Name, email and salesperson details are queried once, on first
' use, and Close or Dispose releases the license.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports ACCTivate.DataAccessHelper
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Exposed to COM with a fixed class GUID and ProgId and no generated class interface, so COM
''' clients reach the members only through IUser and the other implemented interfaces; the private
''' _ComInterop members map those interface calls onto the public ones.
''' </summary>
<Guid("48A3F067-9A6C-3593-AA24-380BCC3D37B5"), ClassInterface(ClassInterfaceType.None), ComVisible(True), ProgId("SyneDor.JaltaLor.User")>  _
Public Class User
    Implements IUser, ILogHeader, IDisposable

    ''' <summary>
    ''' Company the user belongs to; every connection, the application and company options are
    ''' reached through its connection information.
    ''' </summary>
    Private m_Company As Company
    Private m_LogonID As String
    ''' <summary>
    ''' Key of the user's tbAccess record; it selects the user's tbUserOption rows and the extra
    ''' access values.
    ''' </summary>
    Private m_GUIDAccess As Guid
    ''' <summary>
    ''' License held by this user, or Nothing when none was allocated; Refresh hands the same object
    ''' to the new instance, so both refer to one license and either one's Close acts on it.
    ''' </summary>
    Private m_UserLicense As UserLicense

    ''' <summary>
    ''' Salesperson key and restriction flag as reported by the application's validation call,
    ''' carried unchanged through Refresh.
    ''' </summary>
    Private m_SalespersonPKValue As String
    Private m_RestrictBySalesperson As Boolean

    ''' <summary>
    ''' Permission rows of the user, one per group and permission; the view sorts on both columns so
    ''' FindRow can match a two-part key.
    ''' </summary>
    Private m_AccessPermission As DataTable
    Private m_AccessPermissionView As DataView
    ''' <summary>
    ''' Option/value rows of the user; the view sorts on Option for single-key lookups, and
    ''' SetOption keeps this table in step with the database.
    ''' </summary>
    Private m_Options As DataTable
    Private m_OptionsView As DataView

    Public Event Closed(ByVal Sender As Object)

    ''' <summary>
    ''' Authenticates by logon and password; ValidateUser reports the salesperson key, restriction
    ''' flag and access GUID through its arguments, which is why the fields are passed in and then
    ''' handed on to Initialize. A failed check throws before any license or data is touched.
    ''' </summary>
    Friend Sub New(ByVal Company As Company, ByVal LogonID As String, ByVal Password As String, ByVal MachineName As String, ByVal AllocateUserLicense As Boolean)
        Dim newGUIDAccess As System.Guid?
        If Not Company.CompanyConnectionInformation.Application.ValidateUser(Company.CompanyID, LogonID, Password, m_SalespersonPKValue, m_RestrictBySalesperson, newGUIDAccess) Then
            Throw New ACCTivateAuthenticationException("Invalid user name or password.")
        End If
        ' m_UserLicense is still Nothing here; a license appears only when AllocateUserLicense is
        ' True.
        Initialize(Company, LogonID, newGUIDAccess.Value, m_SalespersonPKValue, m_RestrictBySalesperson, m_UserLicense, MachineName, AllocateUserLicense)
    End Sub

    ''' <summary>
    ''' Authenticates by access GUID alone; ValidateAccount supplies the logon name into m_LogonID,
    ''' which the LogonID property then returns for Initialize.
    ''' </summary>
    Friend Sub New(ByVal Company As Company, ByVal GUIDAccess As Guid, ByVal MachineName As String, ByVal AllocateUserLicense As Boolean)
        If Not Company.CompanyConnectionInformation.Application.ValidateAccount(Company.CompanyID, GUIDAccess, m_LogonID, m_SalespersonPKValue, m_RestrictBySalesperson) Then
            Throw New ACCTivateAuthenticationException("Invalid user account.")
        End If
        Initialize(Company, LogonID, GUIDAccess, m_SalespersonPKValue, m_RestrictBySalesperson, m_UserLicense, MachineName, AllocateUserLicense)
    End Sub

    ' Used by Refresh
    Private Sub New(ByVal Company As Company, _
                    ByVal LogonID As String, _
                    ByVal GUIDAccess As Guid, _
                    ByVal SalespersonPKValue As String, _
                    ByVal RestrictBySalesperson As Boolean, _
                    ByVal UserLicense As UserLicense)
        ' Refresh path: reuses the existing license and passes an empty machine name with
        ' allocation off, so no second license is taken and no trading-partner post starts, while
        ' permissions and options are reloaded.
        Initialize(Company, LogonID, GUIDAccess, SalespersonPKValue, RestrictBySalesperson, UserLicense, "", False)
    End Sub

    ''' <summary>
    ''' Creates an object that refers to the specified company, using the specified login.
    ''' </summary>
    ''' <param name="CompanyID">The PK of the tbCompany record that specifies the company.</param>
    ''' <param name="LogonID">The value of the LogonID field in the tbAccess record.</param>
    ''' <param name="Password">A plaintext password that will be hashed and checked against the PasswordHash field.</param>
    Public Sub New(ByVal CompanyID As String, ByVal LogonID As String, ByVal Password As String)
        ' Entry point for outside callers: opens the configured application and the named company,
        ' uses this computer's name, and always allocates a license.
        Me.New(New ApplicationConfiguration().OpenApplication().OpenCompany(CompanyID), LogonID, Password, Common.GetComputerName(), True)
    End Sub

    ''' <summary>
    ''' Posts the trading partners in the background.
    ''' </summary>
    Private Sub PostTradingPartnersInBG()
        ' Runs only when the e-commerce tools or the EDI option is licensed; Or evaluates both
        ' sides, so both license checks always run.
        If Me.Application.IsAuthorized(LicenseOption.eCommerceTools) Or Me.Application.IsAuthorized(LicenseOption.EDI) Then
            Dim currentTime As Date = Now
            Dim lastPartnerRegDate As String = Me.m_Company.GetOptionStr("License", "LastPartnerRegDate")
            Dim parsedLastPartnerRegDate As Date
            If Common.TryParseDate(lastPartnerRegDate, "", Globalization.CultureInfo.InvariantCulture, parsedLastPartnerRegDate) Then
                ' Skips the post when the last stamp is at most one day old or up to 15 minutes
                ' ahead. Example: with a stamp of 10:00, a login at 09:50 that day or 09:59 the
                ' next day returns here, while 10:01 the next day posts again. A missing or
                ' unparsable stamp falls through and posts.
                If currentTime <= parsedLastPartnerRegDate.AddDays(1) AndAlso currentTime >= parsedLastPartnerRegDate.AddMinutes(-15) Then
                    Return
                End If
            End If
            ' The post runs on its own thread so login does not wait on the network call; a new
            ' Thread is a foreground thread by default, so the process does not exit until the
            ' post ends.
            Dim postThread As New System.Threading.Thread(AddressOf PostTradingPartners)
            postThread.Start()
        End If
    End Sub

    Private Sub PostTradingPartners()
        ' Without a license login ID nothing is sent and the stamp is left alone.
        If String.IsNullOrEmpty(Me.Application.License().LoginID) Then
            Return
        End If

        ' Any exception from the query, the request or the stamp write is swallowed; since the
        ' stamp is written only after the request returns, a failure leaves it old and the next
        ' licensed login tries again.
        Try
            Dim rpc As New ACCTivateApp.ACCTivate.XmlRpc()
            rpc.PostRequestReturnString(TradingPartnerUrl, TradingPartners, "", "", False, "text/xml", Nothing, "", "", False, 0)
            ' The stamp uses a fixed invariant pattern so PostTradingPartnersInBG can parse it
            ' back whatever the user's culture.
            Me.m_Company.SetOption("License", "LastPartnerRegDate", Common.FormatDate(Now, "yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'", Globalization.CultureInfo.InvariantCulture))
        Catch ex As Exception
        End Try
    End Sub

    Friend Const TradingPartnerUrl As String = "https://register.vendor.example/edi.aspx"

    ''' <summary>
    ''' Builds the XML body of the post: a Request element holding CompanyID, the license LoginID
    ''' and a Partners list with one Partner per EDI partner. No XML declaration is written, since
    ''' WriteStartDocument is never called.
    ''' </summary>
    Private Function TradingPartners() As String
        Dim sb As New StringBuilder()
        ' HasTransactions is 1 when the partner's GUID appears in any of tbCustomerInfo,
        ' tbCustomerContract, tbEDIOrdersEx, tbShipment or tbWarehouse, otherwise 0; the WHERE
        ' clause leaves out the one partner whose GUID equals the fixed literal.
        Dim query As String = "SELECT p.[GUIDPartner],p.[PartnerID],[HasTransactions]=CASE WHEN EXISTS(SELECT * FROM tbCustomerInfo WHERE GUIDPartner=p.GUIDPartner) OR EXISTS(SELECT * FROM tbCustomerContract WHERE GUIDPartner=p.GUIDPartner) OR EXISTS(SELECT * FROM tbEDIOrdersEx WHERE GUIDPartner=p.GUIDPartner) OR EXISTS(SELECT * FROM tbShipment WHERE GUIDPartner=p.GUIDPartner) OR EXISTS(SELECT * FROM tbWarehouse WHERE GUIDPartner=p.GUIDPartner) THEN 1 ELSE 0 END" & _
                              " FROM [dbo].[tbEDIPartner] p" & _
                              " WHERE COALESCE(p.[GUIDPartner],'')<>" & "{92DE5A66-EF96-4836-AF4E-0022146294CC}".DBQuote(False)

        Dim joinsTable As DataTable
        ' The partners are read fully into a table and the connection closed before any XML is
        ' written.
        Using conn As Connections = m_Company.CompanyConnectionInformation.OpenConnections(15)
            joinsTable = conn.ReturnDataTable(query, "Partner", False)
        End Using

        Using writer As New System.IO.StringWriter()
            Using xmlWriter As New XmlTextWriter(writer)
                xmlWriter.WriteStartElement("Request")
                xmlWriter.WriteStartElement("CompanyID")
                xmlWriter.WriteValue(CompanyID)
                xmlWriter.WriteEndElement()
                xmlWriter.WriteStartElement("LoginID")
                xmlWriter.WriteValue(Me.Application.License.LoginID)
                xmlWriter.WriteEndElement()
                xmlWriter.WriteStartElement("Partners")
                For Each row As DataRow In joinsTable.Rows
                    xmlWriter.WriteStartElement("Partner")
                    xmlWriter.WriteStartElement("GUIDPartner")
                    xmlWriter.WriteValue(Common.ToStringGuid(row("GUIDPartner")))
                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteStartElement("PartnerID")
                    ' Trailing spaces are trimmed from PartnerID before it is written.
                    xmlWriter.WriteValue(RTrim(Common.CStr2(row("PartnerID"))))
                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteStartElement("HasTransactions")
                    ' Written as the words true or false rather than 1 or 0.
                    xmlWriter.WriteValue(If(CBool(row("HasTransactions")), "true", "false"))
                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteEndElement()
                Next
                ' Closes Partners, then the Request root, so the string is taken only after the
                ' document is complete.
                xmlWriter.WriteEndElement()
                xmlWriter.WriteEndElement()
                Return writer.ToString()
            End Using
        End Using
    End Function

    Private Sub Initialize(ByVal Company As Company, _
                           ByVal LogonID As String, _
                           ByVal GUIDAccess As Guid, _
                           ByVal SalespersonPKValue As String, _
                           ByVal RestrictBySalesperson As Boolean, _
                           ByVal UserLicense As UserLicense, _
                           ByVal MachineName As String, _
                           ByVal AllocateUserLicense As Boolean)
        ' Fields are set first so AllocateLicense and the trading-partner post, which read
        ' Company, LogonID and Application, see this user's values.
        m_Company = Company
        m_LogonID = LogonID
        m_GUIDAccess = GUIDAccess
        m_SalespersonPKValue = SalespersonPKValue
        m_RestrictBySalesperson = RestrictBySalesperson
        m_UserLicense = UserLicense

        ' License allocation comes before the permission load; if it throws, the constructor fails
        ' and no User is returned. The trading-partner post starts only on logins that allocate a
        ' license.
        If AllocateUserLicense Then
            AllocateLicense(MachineName)
            PostTradingPartnersInBG()
        End If

        ' Acquire user information.
        Using conn As SqlConnection = Company.CompanyConnectionInformation.OpenDBConnectionADODotNet(15)

            ' Permissions are matched on tbAccess.ID equal to the logon name, while options below
            ' are matched on the access GUID. A null Option becomes an empty string so CStr in
            ' GetAccessPermission never meets DBNull.
            Using cmd As New SqlCommand("SELECT a.ID, p.PermissionGroup, p.Permission, COALESCE(p.[Option], '') AS [Option] FROM tbAccess AS a INNER JOIN tbAccessPermission AS p ON a.GUIDAccess = p.GUIDAccess WHERE a.ID = @ID", _
                                        conn)
                cmd.Parameters.Add("@ID", SqlDbType.VarChar).Value = LogonID
                m_AccessPermission = Common.ReturnDataTable(cmd, "tbAccessPermission", False)
                ' Sorted on PermissionGroup then Permission, the key order GetAccessPermission
                ' passes to FindRow; DataTable comparisons are case-insensitive by default, so a
                ' lookup for vendors finds Vendors.
                m_AccessPermissionView = New DataView(m_AccessPermission, "", "PermissionGroup, Permission", DataViewRowState.CurrentRows)
            End Using

            Using cmd As New SqlCommand("SELECT [Option],Value FROM tbUserOption WHERE GUIDAccess=@GUIDAccess", conn)
                cmd.Parameters.AddWithValue("@GUIDAccess", GUIDAccess)
                m_Options = Common.ReturnDataTable(cmd, "tbUserOption", False)
                ' Sorted on Option so GetOptionStr, GetOptionBool and SetOption can find a row by
                ' option name alone.
                m_OptionsView = New DataView(m_Options, "", "Option", DataViewRowState.CurrentRows)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' m_UserLicense is assigned only after Open succeeds, so a failed allocation leaves it
    ''' Nothing. Success is logged against this user, failure against the application, and the
    ''' license exception is rethrown to the caller.
    ''' </summary>
    Private Sub AllocateLicense(ByVal MachineName As String)
        Dim newUserLicense As UserLicense = Nothing
        Try
            newUserLicense = New UserLicense()
            newUserLicense.Open(Me.Company.CompanyConnectionInformation.Application, Me.Company.CompanyID, LogonID, MachineName)
            m_UserLicense = newUserLicense
            ErrorLog.MsgLog(Me, "Jaltalor user license acquired (OpenUser)", Nothing, "")
        Catch exc As ACCTivateLicenseException
            ErrorLog.MsgLog(Me.Application, "Could not acquire Jaltalor user license: " & exc.Message, Nothing, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new User built from a refreshed Company with the same identity and license; this
    ''' instance is left as it is and keeps the same license reference.
    ''' </summary>
    Public Function Refresh() As User
        Return New User(m_Company.Refresh, m_LogonID, m_GUIDAccess, m_SalespersonPKValue, m_RestrictBySalesperson, m_UserLicense)
    End Function

    Private Function Refresh_ComInterop() As IUser Implements IUser.Refresh
        Return Refresh()
    End Function

    ''' <summary>
    ''' Session with a caller-chosen connection timeout; this is the overload COM callers reach
    ''' through IUser.
    ''' </summary>
    Public Function OpenSession(Optional ByVal ConnectionTimeout As Integer = 15) As Session
        Return New Session(Me, ConnectionTimeout)
    End Function

    ''' <summary>
    ''' A session for one of the program's modules, with the default connection timeout.
    ''' </summary>
    Public Function OpenSession(ByVal [Module] As SessionInfo.MODULES) As Session
        Return New Session(Me)
    End Function

    ''' <summary>
    ''' A session for a licensed product; without that product's licence no session opens.
    ''' </summary>
    Public Function OpenSession(ByVal Product As Global.Framework.Common.Base.License.LicensedProducts) As Session
        ' Turns the product into a LicenseOption by enum member name; a product name with no
        ' matching LicenseOption member makes Enum.Parse throw ArgumentException before any
        ' license check.
        If Not Application.IsAuthorized(CType([Enum].Parse(GetType(LicenseOption), Product.ToString), LicenseOption)) Then Throw New ACCTivateException("Not licensed for " & Product.ToString)
        Return New Session(Me)
    End Function

    ''' <summary>
    ''' The source, transaction and demand passed to this and the next overloads are not used; each
    ''' returns the same plain session as OpenSession(Module).
    ''' </summary>
    Public Function OpenSession(ByVal Source As SessionSources) As Session
        Return New Session(Me)
    End Function

    Public Function OpenSession(ByVal Transaction As EN_TRANSACTION) As Session
        Return New Session(Me)
    End Function

    Public Function OpenSession(ByVal Demand As SessionDemand) As Session
        Return New Session(Me)
    End Function

    ''' <summary>
    ''' A plain session with the default connection timeout; the rights given are not used.
    ''' </summary>
    Public Function OpenSession(ByVal Rights As AccessRights) As Session
        Return New Session(Me)
    End Function

    Private Function OpenSession_ComInterop(Optional ByVal ConnectionTimeout As Integer = 15) As ISession Implements IUser.OpenSession
        Return OpenSession(ConnectionTimeout)
    End Function

    ''' <summary>
    ''' Closes the user and releases the user's license.
    ''' </summary>
    Public Sub Close()
        ' Only a user that holds a license does anything here; a user built without allocation
        ' closes without effect.
        If m_UserLicense IsNot Nothing Then
            Try
                m_UserLicense.Close()
                ' After the license closes, every ADO.NET connection pool in the process is
                ' cleared, including pools shared with other users in the same process.
                SqlClient.SqlConnection.ClearAllPools()
                ErrorLog.MsgLog(Me, "Jaltalor user license released (CloseUser)", Nothing, "")
            Catch exc As ACCTivateLicenseException
                ErrorLog.MsgLog(Me, "Could not release Jaltalor user license: " & exc.Message, Nothing, "")
                ' Release failures are logged and rethrown, so Dispose passes them on as well.
                Throw
            End Try
        End If
    End Sub

    <CLSCompliant(False)>
    Public Function OpenDBConnectionADODB() As ADODB.Connection
        ' The connection is returned without being kept here, so the caller must close it.
        Return Me.CompanyConnectionInformation.OpenDBConnectionADODB()
    End Function

    Public Function OpenDBConnectionADODotNet() As System.Data.SqlClient.SqlConnection
        Return Me.CompanyConnectionInformation.OpenDBConnectionADODotNet(15)
    End Function

    Public ReadOnly Property CompanyID() As String Implements IUser.CompanyID
        Get
            Return Company.CompanyID
        End Get
    End Property

    Public ReadOnly Property LogonID() As String Implements IUser.LogonID
        Get
            Return m_LogonID
        End Get
    End Property

    Public ReadOnly Property GUIDAccess As System.Guid
        Get
            Return m_GUIDAccess
        End Get
    End Property

    Private ReadOnly Property GUIDAccess_ComInterop As String Implements IUser.GUIDAccess
        Get
            ' COM callers get the GUID as a string in ADODB form, or an empty string when that
            ' conversion yields null.
            Return Common.DefaultIfNull(Common.ToAdodbGuid(m_GUIDAccess), "")
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return Me.CompanyConnectionInformation.Application
        End Get
    End Property

    Private ReadOnly Property Application_ComInterop As IApplication Implements IUser.Application
        Get
            Return Me.Application
        End Get
    End Property

    Public ReadOnly Property SalespersonPK As String
        Get
            Return m_SalespersonPKValue
        End Get
    End Property

    Public ReadOnly Property RestrictBySalesperson As Boolean Implements IUser.RestrictBySalesperson
        Get
            Return m_RestrictBySalesperson
        End Get
    End Property

    Public Function GetNextNumber(ByVal TableName As String, ByVal ColumnName As String) As Integer
        Return Me.CompanyConnectionInformation.GetNextNumber(TableName, ColumnName)
    End Function

    Public Function GetNextNumber(ByVal NumberType As String) As String
        Return Me.CompanyConnectionInformation.GetNextNumber(NumberType)
    End Function

    ''' <summary>
    ''' Returns a (case-insensitive) permission to do something for this user.
    ''' </summary>
    ''' <param name="PermissionGroup">The permission group, e.g. "Vendors"</param>
    ''' <param name="Permission">The permission, e.g. "Add"</param>
    Public Function GetAccessPermission(ByVal PermissionGroup As String, ByVal Permission As String) As AccessPermissionType
        ' Looks up the user's row by group and permission in the sorted view, and no row means no
        ' permission. Otherwise the Option letter decides the result whatever its case: y allows,
        ' v is read-only, and m allows modify.
        Dim permissionRow As DataRow = m_AccessPermissionView.FindRow(New Object() {PermissionGroup, Permission})
        If permissionRow Is Nothing Then
            Return AccessPermissionType.NoPermission
        Else
            Select Case CStr(permissionRow("Option")).ToLowerInvariant
                Case "y"
                    Return AccessPermissionType.AllowPermission
                Case "v"
                    Return AccessPermissionType.ReadOnlyPermission
                Case "m"
                    Return AccessPermissionType.ModifyPermission
            End Select
        End If
    End Function

    ''' <summary>
    ''' Returns a (case-insensitive) permission to do something for this user.
    ''' </summary>
    ''' <param name="PermissionGroup">The permission group, e.g. "Vendors"</param>
    ''' <param name="Permission">The permission, e.g. "Add"</param>
    Public Function GetAccessPermission_ComInterop(ByVal PermissionGroup As String, ByVal Permission As String) As String Implements IUser.GetAccessPermission
        ' Converts the enum back to the single letters COM callers expect; any value not listed is
        ' reported as N.
        Select Case Me.GetAccessPermission(PermissionGroup, Permission)
            Case AccessPermissionType.AllowPermission
                Return "Y"
            Case AccessPermissionType.ModifyPermission
                Return "M"
            Case AccessPermissionType.NoPermission
                Return "N"
            Case AccessPermissionType.ReadOnlyPermission
                Return "V"
            Case Else
                Return "N"
        End Select
    End Function

    Public Function GetOptionStr(ByVal OptionName As String) As String Implements IUser.GetOptionStr
        ' Returns Nothing for an option the user has never set, so callers can tell absent from
        ' empty.
        Dim foundRow As DataRow = m_OptionsView.FindRow(OptionName)
        If foundRow Is Nothing Then
            Return Nothing
        Else
            Return foundRow.Field(Of String)("Value")
        End If
    End Function

    Public Function GetOptionBool(ByVal OptionName As String) As Boolean Implements IUser.GetOptionBool
        Dim foundRow As DataRow = m_OptionsView.FindRow(OptionName)
        If foundRow Is Nothing Then
            Return False
        Else
            ' A missing row gives False; a null Value is replaced by an empty string before
            ' CBoolean converts it.
            Return CBoolean(DefaultIfNull(foundRow("Value"), ""), False, False)
        End If
    End Function

    Public Sub SetOption(ByVal OptionName As String, ByVal Value As Object) Implements IUser.SetOption
        Using conn As SqlConnection = Me.CompanyConnectionInformation.OpenDBConnectionADODotNet(15)
            ' Single-statement upsert that updates the user's row for this option or inserts one.
            ' It runs on its own connection, outside any session transaction.
            Using cmd As New SqlCommand("IF EXISTS(SELECT * FROM tbUserOption WHERE GUIDAccess=@GUIDAccess AND [Option]=@Option) UPDATE tbUserOption SET Value=@Value WHERE GUIDAccess=@GUIDAccess AND [Option]=@Option ELSE INSERT INTO tbUserOption(GUIDAccess,[Option],Value) VALUES(@GUIDAccess,@Option,@Value)", _
                                        conn)
                ' Booleans become the text 1 or 0, and that same text goes to both the database
                ' and the cache.
                If TypeOf Value Is Boolean Then
                    Value = If(CBool(Value), "1", "0")
                End If
                cmd.Parameters.AddWithValue("@GUIDAccess", Me.GUIDAccess)
                cmd.Parameters.AddWithValue("@Option", OptionName)
                ' Nothing is stored as a database NULL.
                cmd.Parameters.AddWithValue("@Value", If(Value, DBNull.Value))
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' The cache changes only after ExecuteNonQuery succeeds, so a failed write leaves it
        ' untouched. The lock on m_Options keeps two concurrent SetOption calls from both adding a
        ' row for the same new option.
        SyncLock m_Options
            Dim foundRow As DataRow = m_OptionsView.FindRow(OptionName)
            If foundRow IsNot Nothing Then
                foundRow("Value") = Common.IfNull(Value, "", Nothing)
            Else
                foundRow = m_Options.NewRow
                foundRow("Option") = OptionName
                foundRow("Value") = Common.IfNull(Value, "", Nothing)
                m_Options.Rows.Add(foundRow)
            End If
        End SyncLock
    End Sub

    Public ReadOnly Property CompanyConnectionInformation As CompanyConnectionInformation
        Get
            Return m_Company.CompanyConnectionInformation
        End Get
    End Property

    Private ReadOnly Property CompanyConnectionInformation_ComInterop As ICompanyConnectionInformation Implements IUser.CompanyConnectionInformation
        Get
            Return m_Company.CompanyConnectionInformation
        End Get
    End Property

    Public ReadOnly Property CompanyIniInfo As CompanyIniInfo
        Get
            Return Me.CompanyConnectionInformation.CompanyIniInfo
        End Get
    End Property

    Public ReadOnly Property Company As Company
        Get
            Return m_Company
        End Get
    End Property

    Private ReadOnly Property Company_ComInterop As ICompany Implements IUser.Company
        Get
            Return m_Company
        End Get
    End Property

#Region " Extra access values "

    ''' <summary>
    ''' Set only once a tbAccess row is found, so FullName, SalespersonID, SalespersonName and Email
    ''' share one query per User.
    ''' </summary>
    Private m_ExtraAccessValuesInitialized As Boolean
    Private m_Name As String
    Private m_SalespersonID As String
    Private m_SalespersonName As String
    Private m_Email As String

    ''' <summary>
    ''' Loads the name, email and the linked salesperson's ID and name in one query keyed by the
    ''' access GUID; the command is bound to the Connections object's connection and transaction.
    ''' </summary>
    Private Sub GetExtraAccessValues()
        Using conn As ACCTivate.Connections = Me.CompanyConnectionInformation.OpenConnections(15)
            Dim sSQL As String = "SELECT a.Name, a.EMail, s.SalespersonID, s.Name As SalespersonName FROM tbAccess a LEFT OUTER JOIN tbSalespersonInfo s ON s.GUIDSalesperson = a.GUIDSalesperson WHERE GUIDAccess = @GUIDAccess"
            Dim cmd As New SqlCommand(sSQL, conn.ConnectionADODotNet, conn.TransactionADODotNet)
            cmd.Parameters.Add("@GUIDAccess", SqlDbType.UniqueIdentifier).Value = m_GUIDAccess
            Dim dr As DataRow = conn.ReturnDataRow(cmd, "tbAccess")
            ' The LEFT OUTER JOIN still yields a row for a user without a matching salesperson,
            ' with null salesperson columns. Only when no tbAccess row exists does the flag stay
            ' False, every property access query again, and all four values stay Nothing.
            If dr IsNot Nothing Then
                m_Name = Common.CStr2(dr("Name"))
                m_SalespersonID = Common.CStr2(dr("SalespersonID"))
                m_SalespersonName = Common.CStr2(dr("SalespersonName"))
                m_Email = Common.CStr2(dr("EMail"))
                m_ExtraAccessValuesInitialized = True
            End If
        End Using
    End Sub

    Public ReadOnly Property FullName() As String Implements IUser.FullName
        Get
            ' First access to any of the four properties fills all of them.
            If Not m_ExtraAccessValuesInitialized Then
                GetExtraAccessValues()
            End If
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property SalespersonID() As String Implements IUser.SalespersonID
        Get
            If Not m_ExtraAccessValuesInitialized Then
                GetExtraAccessValues()
            End If
            Return m_SalespersonID
        End Get
    End Property

    Public ReadOnly Property SalespersonName() As String Implements IUser.SalespersonName
        Get
            If Not m_ExtraAccessValuesInitialized Then
                GetExtraAccessValues()
            End If
            Return m_SalespersonName
        End Get
    End Property

    Public ReadOnly Property Email() As String Implements IUser.Email
        Get
            If Not m_ExtraAccessValuesInitialized Then
                GetExtraAccessValues()
            End If
            Return m_Email
        End Get
    End Property

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Close runs only on an explicit Dispose; the class has no finalizer, so an undisposed
        ' User never calls Close on its license by itself.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Close()
            End If
        End If
        ' Marked disposed even when disposing is False, so any later call does nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " ILogHeader "

    Public ReadOnly Property LogHeader() As ErrorLog.LogHeader Implements ILogHeader.LogHeader
        Get
            ' Starts from the application's header and adds the SQL version, database version,
            ' company, country edition and logon name, so log entries with this user as source
            ' identify the company and user.
            Dim header As ACCTivate.ErrorLog.LogHeader = Me.Application.LogHeader
            header.SqlVersion = Me.CompanyConnectionInformation.GetSQLVersion
            header.DBVersion = Me.CompanyConnectionInformation.GetDbVersion
            header.CompanyID = Me.CompanyID
            header.CountryEdition = Me.Company.CountryEdition
            header.LogonID = LogonID()
            Return header
        End Get
    End Property

#End Region

End Class
End Namespace
