Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Collections.Generic
Imports System.Text
Imports System.Security.Cryptography


Namespace ACCTivateApp.ACCTivate
  ''' <summary>
  ''' Holds one license state. It is built from validated license XML by Initialize, from
  ''' command-line switches by NewInsecure, or as an expired trial when data is missing or unusable.
  ''' It round-trips through IXmlSerializable by way of ApplicationLicenseInformationSerializable,
  ''' and ToXML can re-emit it as response XML carrying a local signature.
  ''' </summary>
  Public Class ApplicationLicenseInformation
    Implements IApplicationLicenseInformation, IXmlSerializable

    ''' <summary>
    ''' Members keep their default numbering of 0 to 2. The Restriction property hands the stored
    ''' value out as the interface's enum type, so the two enums are matched by number, not by name.
    ''' </summary>
    Public Enum TrialRestriction
      None
      Time
      Runs
    End Enum

    ''' <summary>
    ''' Numbered 0 to 3. LongTrialMessagePriority converts the stored value to the interface's enum
    ''' by number, so both enums must agree on numbering.
    ''' </summary>
    Public Enum MessagePriority
      None
      Information
      Warning
      Critical
    End Enum

    ''' <summary>
    ''' Set only by Initialize, when the current time is after the grace-period start and no later
    ''' than the expiration date. Clear does not reset it.
    ''' </summary>
    Private m_InGracePeriod As Boolean
    ''' <summary>
    ''' Either the response's own /Response/Now time or the local time when a fallback or insecure
    ''' license was made. Clear leaves it untouched.
    ''' </summary>
    Private m_Timestamp As DateTime
    Private m_Licensed As Boolean

    Private m_Trial As Boolean
    Private m_Expired As Boolean
    Private m_Deactivated As Boolean
    ''' <summary>
    ''' Bit N-1 records whether LicenseOption N is granted. Clear sizes it to the largest option
    ''' value, but after ReadXml its length is a multiple of 32.
    ''' </summary>
    Private m_LicenseBits As BitArray

    Private m_ShortTrialMessage As String
    Private m_LongTrialMessage As String
    Private m_LongTrialMessagePriority As MessagePriority

    ''' <summary>
    ''' Time whenever an expiration date or a forced expiry applies, and None for a non-trial
    ''' license without an expiration date.
    ''' </summary>
    Private m_Restriction As TrialRestriction

    ''' <summary>
    ''' Whole days left before expiration; zero whenever the license is forced into the expired
    ''' state.
    ''' </summary>
    Private m_TrialCount As Integer

    Private m_DesktopUserCount As Integer
    Private m_MobileDeviceCount As Integer
    Private m_EDIPartnerCount As Integer
    Private m_WebStoreCount As Integer

    ''' <summary>
    ''' Nothing means the element was missing or did not parse as a date.
    ''' </summary>
    Private m_StartDate As Nullable(Of DateTime)
    Private m_GracePeriodStartDate As Nullable(Of DateTime)
    Private m_ExpirationDate As Nullable(Of DateTime)

    Private m_Message As String

    ''' <summary>
    ''' Identity fields below are not reset by Clear, which is why InitializeNewTrialExpired and
    ''' NewInsecure assign machine ID and counter themselves.
    ''' </summary>
    Private m_GUIDRegistration As Nullable(Of Guid)
    Private m_LoginID As String
    Private m_MachineID As String
    Private m_Counter As Integer
    Private m_LicensedTo As String
    Private m_RegisteredBy As String
    ''' <summary>
    ''' The value "any" switches off the version check in Initialize and drops the element from
    ''' ToXML.
    ''' </summary>
    Private m_LatestAllowedVersion As String

    ''' <summary>
    ''' Option numbers granted by ApplyBits to expired trials and to insecure licenses without /O.
    ''' Each must be at least 1 and within the bit array, or ApplyBits throws.
    ''' </summary>
    Private Shared TRIAL_OPTIONS() As LicenseOption = {2, 3, 4, 5, 6, 7, 8, 10, 14, 4, 17, 34, 19, 24, 26, 31}


    ''' <summary>
    ''' Enum.Parse accepts a case-sensitive member name or a numeric string. Any failure, including
    ''' an unknown name or Nothing, yields 0, which callers treat as no option.
    ''' </summary>
    Public Shared Function ParseLicenseBit(ByVal Value As String) As LicenseOption
      Try
        ParseLicenseBit = System.Enum.Parse(GetType(LicenseOption), Value)
      Catch ex As Exception
        ParseLicenseBit = 0
      End Try
    End Function

    ''' <summary>
    ''' Copies status, options, messages, counts and dates into a fresh instance. The bit array is
    ''' cloned, so changing bits on the copy does not affect this instance.
    ''' </summary>
    Public Function Clone() As ApplicationLicenseInformation
      Clone = New ApplicationLicenseInformation

      Clone.m_Licensed = m_Licensed

      Clone.m_Trial = m_Trial
      Clone.m_Expired = m_Expired
      Clone.m_Deactivated = m_Deactivated
      Clone.m_LicenseBits = m_LicenseBits.Clone()

      Clone.m_ShortTrialMessage = m_ShortTrialMessage
      Clone.m_LongTrialMessage = m_LongTrialMessage
      Clone.m_Restriction = m_Restriction
      Clone.m_TrialCount = m_TrialCount
      Clone.m_StartDate = m_StartDate

      Clone.m_DesktopUserCount = m_DesktopUserCount
      Clone.m_MobileDeviceCount = m_MobileDeviceCount
      Clone.m_EDIPartnerCount = m_EDIPartnerCount
      Clone.m_WebStoreCount = m_WebStoreCount
      Clone.m_ExpirationDate = m_ExpirationDate

      Clone.m_Message = m_Message
      Clone.m_LicensedTo = m_LicensedTo
      Clone.m_RegisteredBy = m_RegisteredBy
      Clone.m_LatestAllowedVersion = m_LatestAllowedVersion

    End Function

    ''' <summary>
    ''' Returns the license-derived fields to an unlicensed, non-trial state. Enum.GetValues returns
    ''' values sorted by magnitude, so the last one is the largest option number; a bit array of
    ''' that length gives every option from 1 to that maximum an index N-1.
    ''' </summary>
    Public Sub Clear()
      Dim LicenseBits() As LicenseOption

      m_Licensed = False

      m_Trial = False
      m_Expired = False
      m_Deactivated = False
      LicenseBits = [Enum].GetValues(GetType(LicenseOption))
      m_LicenseBits = New BitArray(LicenseBits(LicenseBits.Length - 1))

      m_ShortTrialMessage = ""
      m_LongTrialMessage = ""
      m_Restriction = TrialRestriction.None
      m_TrialCount = 0
      m_StartDate = Nothing

      m_DesktopUserCount = 0
      m_MobileDeviceCount = 0
      m_EDIPartnerCount = 0
      m_WebStoreCount = 0
      m_ExpirationDate = Nothing

      m_Message = ""
      m_LicensedTo = ""
      m_RegisteredBy = ""
      ' "any" is the sentinel for no version limit, used consistently by Initialize, ToXML and
      ' ReadXml.
      m_LatestAllowedVersion = "any"

    End Sub

    Public ReadOnly Property Timestamp As DateTime Implements IApplicationLicenseInformation.Timestamp
      Get
        Timestamp = m_Timestamp
      End Get
    End Property

    Public ReadOnly Property Licensed As Boolean Implements IApplicationLicenseInformation.Licensed
      Get
        Licensed = m_Licensed
      End Get
    End Property

    Public ReadOnly Property Trial As Boolean Implements IApplicationLicenseInformation.Trial
      Get
        Trial = m_Trial
      End Get
    End Property

    Public ReadOnly Property Expired As Boolean Implements IApplicationLicenseInformation.Expired
      Get
        Expired = m_Expired
      End Get
    End Property

    Public ReadOnly Property InGracePeriod As Boolean Implements IApplicationLicenseInformation.InGracePeriod
      Get
        InGracePeriod = m_InGracePeriod
      End Get
    End Property

    ''' <summary>
    ''' Hands out a copy so callers cannot change the granted options through it.
    ''' </summary>
    Public ReadOnly Property LicenseBits As BitArray
      Get
        LicenseBits = m_LicenseBits.Clone()
      End Get
    End Property

    Public ReadOnly Property ShortTrialMessage As String Implements IApplicationLicenseInformation.ShortTrialMessage
      Get
        ShortTrialMessage = m_ShortTrialMessage
      End Get
    End Property

    Public ReadOnly Property LongTrialMessage As String Implements IApplicationLicenseInformation.LongTrialMessage
      Get
        LongTrialMessage = m_LongTrialMessage
      End Get
    End Property

    Public ReadOnly Property LongTrialMessagePriority As ACCTivateAppInterfaces.MessagePriority Implements IApplicationLicenseInformation.LongTrialMessagePriority
      Get
        LongTrialMessagePriority = m_LongTrialMessagePriority
      End Get
    End Property

    Public ReadOnly Property Restriction As ACCTivateAppInterfaces.TrialRestriction Implements IApplicationLicenseInformation.Restriction
      Get
        Restriction = m_Restriction
      End Get
    End Property

    Public ReadOnly Property TrialCount As Integer Implements IApplicationLicenseInformation.TrialCount
      Get
        TrialCount = m_TrialCount
      End Get
    End Property

    ''' <summary>
    ''' An unset start date comes back as the default DateTime (year 1), not Nothing.
    ''' </summary>
    Public ReadOnly Property StartDate As DateTime Implements IApplicationLicenseInformation.StartDate
      Get
        StartDate = If(m_StartDate, New DateTime)
      End Get
    End Property

    Public ReadOnly Property DesktopUserCount As Integer Implements IApplicationLicenseInformation.DesktopUserCount
      Get
        DesktopUserCount = m_DesktopUserCount
      End Get
    End Property

    Public ReadOnly Property MobileDeviceCount As Integer Implements IApplicationLicenseInformation.MobileDeviceCount
      Get
        MobileDeviceCount = m_MobileDeviceCount
      End Get
    End Property

    Public ReadOnly Property EDIPartnerCount As Integer Implements IApplicationLicenseInformation.EDIPartnerCount
      Get
        EDIPartnerCount = m_EDIPartnerCount
      End Get
    End Property

    Public ReadOnly Property WebStoreCount As Integer Implements IApplicationLicenseInformation.WebStoreCount
      Get
        WebStoreCount = m_WebStoreCount
      End Get
    End Property

    ''' <summary>
    ''' The nullable form. The interface's ExpirationDate is served by TrialEndDate instead, which
    ''' maps Nothing to the default DateTime.
    ''' </summary>
    Public ReadOnly Property ExpirationDate As Nullable(Of Date)
      Get
        ExpirationDate = m_ExpirationDate
      End Get
    End Property
    Private ReadOnly Property TrialEndDate As Date Implements IApplicationLicenseInformation.ExpirationDate
      Get
        TrialEndDate = If(m_ExpirationDate, New DateTime)
      End Get
    End Property


    Public ReadOnly Property LicensedTo As String Implements IApplicationLicenseInformation.LicensedTo
      Get
        LicensedTo = m_LicensedTo
      End Get
    End Property

    Public ReadOnly Property RegisteredBy As String Implements IApplicationLicenseInformation.RegisteredBy
      Get
        RegisteredBy = m_RegisteredBy
      End Get
    End Property

    Public ReadOnly Property LatestAllowedVersion As String Implements IApplicationLicenseInformation.LatestAllowedVersion
      Get
        LatestAllowedVersion = m_LatestAllowedVersion
      End Get
    End Property

    Public ReadOnly Property Message As String Implements IApplicationLicenseInformation.Message
      Get
        Message = m_Message
      End Get
    End Property

    Public ReadOnly Property GUIDRegistration As Nullable(Of Guid)
      Get
        GUIDRegistration = m_GUIDRegistration
      End Get
    End Property

    Public ReadOnly Property LoginID As String Implements IApplicationLicenseInformation.LoginID
      Get
        LoginID = m_LoginID
      End Get
    End Property

    Public ReadOnly Property MachineID As String Implements IApplicationLicenseInformation.MachineID
      Get
        MachineID = m_MachineID
      End Get
    End Property

    Public ReadOnly Property Counter As Integer Implements IApplicationLicenseInformation.Counter
      Get
        Counter = m_Counter
      End Get
    End Property

    ''' <summary>
    ''' Example with 40 bits: (40+31)\32 gives 2 words, and CopyTo packs bits 0–31 into word 0 and
    ''' bits 32–39 into word 1. The loop writes word 1 first, so the string is 16 hex characters,
    ''' most significant word first. This is the layout SetLicOptions reads back.
    ''' </summary>
    Public Function LicOptions() As String

      Dim LicComponent((LicenseBits.Length + 31) \ 32 - 1) As Int32
      Dim LicString As New Text.StringBuilder
      Dim I As Integer

      LicenseBits.CopyTo(LicComponent, 0)

      For I = UBound(LicComponent) To 0 Step -1
        LicString.Append(PadHexWithZeros(LicComponent(I), 8))
      Next

      LicOptions = LicString.ToString

    End Function

    ''' <summary>
    ''' Inverse of LicOptions: each 8-character chunk is one Int32 word, and the first chunk is the
    ''' highest word. With 16 characters, J is 1 and chunk 0 lands in arrComponents(1). Characters
    ''' beyond a multiple of 8 are ignored, an empty string gives a zero-length bit array, and a
    ''' non-hex chunk throws.
    ''' </summary>
    Private Sub SetLicOptions(ByVal Value As String)

      Dim I As Integer
      Dim J As Integer = (Len(Value) \ 8) - 1
      Dim arrComponents(J) As Int32

      For I = 0 To J
        arrComponents(J - I) = Int32.Parse(Mid(Value, I * 8 + 1, 8), System.Globalization.NumberStyles.HexNumber)
      Next

      ' The BitArray constructor for Int32 words gives 32 bits per word, so the length becomes a
      ' multiple of 32 whatever the count was before.
      m_LicenseBits = New BitArray(arrComponents)

    End Sub


    ''' <summary>
    ''' Produces a Response document in the shape Initialize reads. The signature attribute is
    ''' computed over the exact text of the Now, Status and Result elements, so that text must be
    ''' final before signing.
    ''' </summary>
    Public Function ToXML() As String

      Dim strXML As New System.Text.StringBuilder
      Dim strResponse As New System.Text.StringBuilder
      Dim strLicOptions As New System.Text.StringBuilder
      Dim I As Integer

      ' Checked only in debug builds; release builds serialize non-trial licenses the same way.
      Debug.Assert(m_Trial)

      strResponse.Append("<Now>")
      ' Converted to UTC and written in the sortable "s" format with a trailing Z. The date
      ' elements below use the same form.
      strResponse.Append(m_Timestamp.ToUniversalTime().ToString("s") & "Z")
      strResponse.Append("</Now>")
      strResponse.Append("<Status>Success</Status>")

      strResponse.Append("<Result>")

      If m_GUIDRegistration IsNot Nothing Then
        strResponse.Append("<GUIDRegistration>")
        strResponse.Append(m_GUIDRegistration.Value.ToString("B"))
        strResponse.Append("</GUIDRegistration>")
      Else
        strResponse.Append("<GUIDRegistration />")
      End If

      If m_LoginID <> "" Then
        strResponse.Append("<LoginID>")
        strResponse.Append(m_LoginID)
        strResponse.Append("</LoginID>")
      Else
        strResponse.Append("<LoginID />")
      End If

      If m_MachineID <> "" Then
        strResponse.Append("<MachineID>")
        strResponse.Append(m_MachineID)
        strResponse.Append("</MachineID>")
      Else
        strResponse.Append("<MachineID />")
      End If

      strResponse.Append("<Counter>")
      strResponse.Append(m_Counter)
      strResponse.Append("</Counter>")

      ' Only options 1 through 32 are written, each as its enum name. These are names
      ' ParseLicenseBit maps back to the same bit on reading.
      For I = 1 To 32

        If IsAuthorized(I) Then
          strLicOptions.Append("<Option>")
          strLicOptions.Append(EscapeHTML(CType(I, LicenseOption).ToString, False))
          strLicOptions.Append("</Option>")
        End If

      Next

      ' An empty self-closing element when no option among the first 32 is granted.
      If strLicOptions.Length <> 0 Then
        strResponse.Append("<Options>")
        strResponse.Append(strLicOptions)
        strResponse.Append("</Options>")
      Else
        strResponse.Append("<Options />")
      End If

      strResponse.Append("<DesktopUserCount>")
      strResponse.Append(CStr(m_DesktopUserCount))
      strResponse.Append("</DesktopUserCount>")

      strResponse.Append("<MobileDeviceCount>")
      strResponse.Append(CStr(m_MobileDeviceCount))
      strResponse.Append("</MobileDeviceCount>")

      strResponse.Append("<EDIPartnerCount>")
      strResponse.Append(CStr(m_EDIPartnerCount))
      strResponse.Append("</EDIPartnerCount>")

      strResponse.Append("<WebStoreCount>")
      strResponse.Append(CStr(m_WebStoreCount))
      strResponse.Append("</WebStoreCount>")

      If m_StartDate IsNot Nothing Then
        strResponse.Append("<StartDate>")
        strResponse.Append(EscapeHTML(m_StartDate.Value.ToUniversalTime.ToString("s") & "Z", False))
        strResponse.Append("</StartDate>")
      Else
        strResponse.Append("<StartDate />")
      End If

      If m_GracePeriodStartDate IsNot Nothing Then
        strResponse.Append("<GracePeriodStartDate>")
        strResponse.Append(EscapeHTML(m_GracePeriodStartDate.Value.ToUniversalTime.ToString("s") & "Z", False))
        strResponse.Append("</GracePeriodStartDate>")
      Else
        strResponse.Append("<GracePeriodStartDate />")
      End If

      If m_ExpirationDate IsNot Nothing Then
        strResponse.Append("<ExpirationDate>")
        strResponse.Append(EscapeHTML(m_ExpirationDate.Value.ToUniversalTime.ToString("s") & "Z", False))
        strResponse.Append("</ExpirationDate>")
      Else
        strResponse.Append("<ExpirationDate />")
      End If

      If m_LicensedTo <> "" Then
        strResponse.Append("<LicensedTo>")
        strResponse.Append(EscapeHTML(m_LicensedTo, False))
        strResponse.Append("</LicensedTo>")
      Else
        strResponse.Append("<LicensedTo />")
      End If

      If m_RegisteredBy <> "" Then
        strResponse.Append("<RegisteredBy>")
        strResponse.Append(EscapeHTML(m_RegisteredBy, False))
        strResponse.Append("</RegisteredBy>")
      Else
        strResponse.Append("<RegisteredBy />")
      End If

      If m_Message <> "" Then
        strResponse.Append("<Message>")
        strResponse.Append(EscapeHTML(m_Message, False))
        strResponse.Append("</Message>")
      Else
        strResponse.Append("<Message />")
      End If

      strResponse.Append("<Trial>")
      ' The Boolean reaches the element in its string form, True or False.
      strResponse.Append(EscapeHTML(m_Trial, False))
      strResponse.Append("</Trial>")

      ' Left out when unlimited; Initialize turns a missing element back into "any".
      If m_LatestAllowedVersion <> "any" Then
        strResponse.Append("<LatestAllowedVersion>")
        strResponse.Append(EscapeHTML(m_LatestAllowedVersion, False))
        strResponse.Append("</LatestAllowedVersion>")
      End If

      strResponse.Append("</Result>")


      ' The signature covers only the inner elements, not the Response tag or its attribute.
      strXML.Append("<Response LocalSignature=""" & EscapeHTML(GenerateLocalSignature(strResponse.ToString), False) & """>")
      strXML.Append(strResponse)
      strXML.Append("</Response>")

      Return strXML.ToString

    End Function

    ''' <summary>
    ''' MD5 over the UTF-8 bytes of a fixed prefix followed by the value, then Base64-encoded. The
    ''' 16-byte hash always yields a 24-character string, and identical input always gives the same
    ''' result.
    ''' </summary>
    Friend Shared Function GenerateLocalSignature(ByVal Value As String) As String

      Return (Convert.ToBase64String(New MD5CryptoServiceProvider().ComputeHash(Encoding.UTF8.GetBytes("<LOCAL_SIGNATURE_SALT>" & Value))))

    End Function

    ''' <summary>
    ''' With 40 bits, option 1 reads index 0 and option 40 reads index 39. Option 0 or 41 returns
    ''' False instead of throwing.
    ''' </summary>
    Public Function IsAuthorized(ByVal OptionNum As LicenseOption) As Boolean Implements IApplicationLicenseInformation.IsAuthorized

      If OptionNum < 1 Or OptionNum > m_LicenseBits.Length Then
        Return False
      End If

      Return (m_LicenseBits(OptionNum - 1))

    End Function

    ''' <summary>
    ''' Depends only on this fixed list, never on which bits are granted.
    ''' </summary>
    Public Function IsDiscontinued(ByVal OptionNum As LicenseOption) As Boolean Implements IApplicationLicenseInformation.IsDiscontinued

      Dim DiscontinuedOptions As LicenseOption() = {LicenseOption.CommissionsSalesSupport}

      If DiscontinuedOptions.Contains(OptionNum) Then
        Return True
      End If

      Return False

    End Function

    ''' <summary>
    ''' Starts from the cleared state. Identity fields and the timestamp keep their type defaults
    ''' until a factory or Initialize sets them.
    ''' </summary>
    Public Sub New()

      Clear()

    End Sub


    ''' <summary>
    ''' Fetches the registration service's clock with a fresh request ID and returns it only after
    ''' the reply is validated and its Now element parses. Every failure, including network and
    ''' parse exceptions, falls back to local Now.
    ''' </summary>
    Public Shared Function GetCurrentTime(ByVal Config As ApplicationConfiguration) As DateTime

      Try

        Dim objXML As New XmlRpc
        Dim strRequestID As String
        Dim strServerResponse As String

        strRequestID = GetGUID()
        strServerResponse = objXML.GetRequestReturnString("https://registration.example/reg.aspx?Request=GetDate&RequestID=" & EscapeURL(strRequestID) & "&Version=" & EscapeURL(GetACCTivateVersion().ToString), "", "", False, Nothing, "", "", False, 0)

        Dim objDoc As XPathDocument = XmlRpc.NewXPathDocument(strServerResponse, False, True, Nothing)
        Dim objNavigator As XPathNavigator = objDoc.CreateNavigator
        Dim dtServerTime As DateTime

        ' The request ID is passed along so the validation can check the reply against this
        ' request.
        If ApplicationLicense.ValidateResponse(Config, strServerResponse, objNavigator, strRequestID, "", False, Nothing) Then

          If TryParseDate(GetXPathValue(objNavigator, "/Response/Now", Nothing), "", Globalization.CultureInfo.InvariantCulture, dtServerTime) Then
            Dim dtLocalTime As DateTime = Now
            Dim span As TimeSpan = dtLocalTime.Subtract(dtServerTime)

            span = span.Duration
            ' 36,000,000,000 ticks of 100 ns each is 3,600 seconds, one hour. A larger gap is only
            ' logged; the server time is still returned.
            If span.Ticks > 36000000000 Then
              MsgLog(Config, "System and webservice time differ by more than an hour.  System clock: " & dtLocalTime.ToUniversalTime().ToString("s") & "Z.  Webservice clock: " & dtServerTime.ToUniversalTime().ToString("s") & "Z", Nothing, "")
            End If
            Return dtServerTime
          End If

        Else
          MsgLog(Config, "Evvobex registration webservice GetDate request returned an invalid signature.", Nothing, "")
        End If

      Catch ex As Exception
        MsgLog(Config, "Evvobex registration webservice GetDate request resulted in an exception: " & ex.Message, Nothing, "")
      End Try

      ' Reached on failed validation, an unparsable date, or any exception.
      Return Now

    End Function

    ''' <summary>
    ''' Creates an instance and moves it into the expired-trial state through
    ''' InitializeNewTrialExpired.
    ''' </summary>
    Friend Shared Function NewTrialExpired(ByVal Config As ApplicationConfiguration, ByVal HostedCompanyInfo As ApplicationLicense.HostedCompanyInformation, Optional ByVal LongMessage As String = "", Optional ByVal ShortMessage As String = "") As ApplicationLicenseInformation

      NewTrialExpired = New ApplicationLicenseInformation
      NewTrialExpired.InitializeNewTrialExpired(Config, HostedCompanyInfo)

    End Function

    ''' <summary>
    ''' Fallback state for missing or unusable license data: trial and expired, only TRIAL_OPTIONS
    ''' granted, Licensed False, one desktop user. Clear does not touch machine ID, counter or
    ''' message priority, so they are set here.
    ''' </summary>
    Friend Sub InitializeNewTrialExpired(ByVal Config As ApplicationConfiguration, ByVal HostedCompanyInfo As ApplicationLicense.HostedCompanyInformation, Optional ByVal LongMessage As String = "", Optional ByVal ShortMessage As String = "")

      Clear()

      If HostedCompanyInfo IsNot Nothing Then
        m_MachineID = HostedCompanyInfo.MachineID
        m_Counter = HostedCompanyInfo.Counter
      Else
        m_MachineID = ""
        m_Counter = 0
      End If

      ' Local clock only; no server time is fetched on this path.
      Me.m_Timestamp = Now
      Me.m_Trial = True
      Me.m_Expired = True
      Me.m_Deactivated = False

      ApplyBits(TRIAL_OPTIONS)

      If LongMessage <> "" Then
        m_LongTrialMessage = LongMessage
      Else
        m_LongTrialMessage = "Acctivate trial period has expired." & vbCrLf & vbCrLf &
                             "Program operation will be restricted." & vbCrLf & vbCrLf &
                             Config.RegistrationInstructions
      End If

      If ShortMessage <> "" Then
        m_ShortTrialMessage = ShortMessage
      Else
        m_ShortTrialMessage = "Trial has expired"
      End If

      m_LongTrialMessagePriority = MessagePriority.Critical

      m_DesktopUserCount = 1
      m_Licensed = False

    End Sub

    ''' <summary>
    ''' Builds a license entirely from command-line switches with no validation step: licensed, not
    ''' a trial, not expired, with 500 desktop users.
    ''' </summary>
    Friend Shared Function NewInsecure(ByVal Config As ApplicationConfiguration) As ApplicationLicenseInformation

      Dim LicOptionsHex As String

      NewInsecure = New ApplicationLicenseInformation

      LicOptionsHex = GetCommandArg("/O", Config.CommandLine)
      Dim LicOptions As Long
      ' /O is read as hexadecimal. For example, "5" (binary 101) sets indices 0 and 2, granting
      ' options 1 and 3. Without a parseable value, the trial option set is used instead.
      If LicOptionsHex <> "" AndAlso Long.TryParse(LicOptionsHex, Globalization.NumberStyles.AllowHexSpecifier, Globalization.CultureInfo.InvariantCulture.NumberFormat, LicOptions) Then
        ' Stops at the end of the bit array or at index 62, whichever is lower; higher bits of the
        ' value are ignored.
        For I = 0 To Math.Min(NewInsecure.m_LicenseBits.Count - 1, 62)
          NewInsecure.m_LicenseBits(I) = ((LicOptions And (1L << I)) <> 0)
        Next
      Else
        NewInsecure.ApplyBits(TRIAL_OPTIONS)
      End If

      'these options can be turned on and off if required for testing of a particular feature
      NewInsecure.SetOrClearBit(Config.CommandLine, "/SHIPWS", LicenseOption.ShipStationIntegration)
      ' These switches run after the /O bits. A value of exactly "0" or "1" overrides a bit; any
      ' other value leaves it as it was.
      NewInsecure.SetOrClearBit(Config.CommandLine, "/LOTS", LicenseOption.LotTracking)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/JC", LicenseOption.PurchasingWorkflow)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/CSS", LicenseOption.CommissionsSalesSupport)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/SHOP", LicenseOption.ShoppingCart)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/ISSUE", LicenseOption.Issues)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/PURCHWIZ", LicenseOption.PurchaseOrderWizard)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/SVCSCHED", LicenseOption.SchedulingJobIntegration)
      ' One switch sets or clears every listed handheld option together.
      NewInsecure.SetOrClearBit(Config.CommandLine, "/HANDHELD", {LicenseOption.HandHeld, LicenseOption.HandheldReceiving, LicenseOption.HandHeldOrderFulfillmentPicking, LicenseOption.HandHeldOrderFulfillmentPacking, LicenseOption.HandheldShipping})
      NewInsecure.SetOrClearBit(Config.CommandLine, "/KITTING", LicenseOption.KittingBundling)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/ASSORT", LicenseOption.KittingAssortmentPacks)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/SVCBILL", LicenseOption.SchedulingJobBillingIntegration)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/EDISALES", LicenseOption.EDISales)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/EDIWH", LicenseOption.EDIWarehouse)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/SHIPPING", LicenseOption.Shipping)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/WHLOC", LicenseOption.APIIntegration)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/VARASM", LicenseOption.VariableAssembly)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/LANDED", LicenseOption.LandedCost)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/CUSTKIT", LicenseOption.Kitting)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/AVATAX", LicenseOption.AvalaraAvataxIntegration)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/SVAULT", LicenseOption.Sypris)
      NewInsecure.SetOrClearBit(Config.CommandLine, "/TRACE", LicenseOption.LotTraceability)

      NewInsecure.m_MachineID = ""
      NewInsecure.m_Counter = 0
      NewInsecure.m_Timestamp = Now
      NewInsecure.m_Licensed = True
      NewInsecure.m_Trial = False
      NewInsecure.m_Expired = False
      NewInsecure.m_Deactivated = False

      NewInsecure.m_DesktopUserCount = 500
      NewInsecure.m_LatestAllowedVersion = "any"
      ' TryParse writes 0 when it fails, so the default of 3 is assigned explicitly. A missing
      ' /EDICount therefore gives 3, while an explicit 0 is kept.
      If Not Integer.TryParse(GetCommandArg("/EDICount", Config.CommandLine), NewInsecure.m_EDIPartnerCount) Then
        NewInsecure.m_EDIPartnerCount = 3
      End If

    End Function

    ''' <summary>
    ''' Parses HostedCompanyInfo.LicenseSummary itself, so HostedCompanyInfo must not be Nothing.
    ''' Every handled failure ends in the expired-trial state plus a log line; exceptions of other
    ''' types propagate to the caller.
    ''' </summary>
    Friend Sub New(ByVal Config As ApplicationConfiguration, ByVal HostedCompanyInfo As ApplicationLicense.HostedCompanyInformation)

      If HostedCompanyInfo.LicenseSummary = "" Then
        InitializeNewTrialExpired(Config, HostedCompanyInfo)
        MsgLog(Config, "License information is empty", Nothing, "")
        Exit Sub
      End If

      Dim objDoc As XPathDocument
      Dim objNavigator As XPathNavigator

      Try
        ' Only ACCTivateException from parsing is turned into the fallback.
        objDoc = XmlRpc.NewXPathDocument(HostedCompanyInfo.LicenseSummary, False, True, Nothing)
        objNavigator = objDoc.CreateNavigator
      Catch ex As ACCTivateException
        InitializeNewTrialExpired(Config, HostedCompanyInfo)
        MsgLog(Config, String.Format("Error parsing license XML: {0}", ex.Message), Nothing, "")
        Exit Sub
      End Try

      Try
        Initialize(Config, HostedCompanyInfo, HostedCompanyInfo.LicenseSummary, objNavigator)
      Catch ex As ACCTivateApplicationLicenseException
        InitializeNewTrialExpired(Config, HostedCompanyInfo)
        MsgLog(Config, String.Format("Error initializing license information: {0}", ex.Message), Nothing, "")
        Exit Sub
      End Try

    End Sub

    ''' <summary>
    ''' For callers that already hold parsed XML. Only ACCTivateApplicationLicenseException from
    ''' Initialize is converted into the fallback.
    ''' </summary>
    Friend Sub New(ByVal Config As ApplicationConfiguration, ByVal HostedCompanyInfo As ApplicationLicense.HostedCompanyInformation, ByVal LicenseSummary As String, ByVal LicenseNavigator As XPathNavigator)

      Try
        Initialize(Config, HostedCompanyInfo, LicenseSummary, LicenseNavigator)
      Catch ex As ACCTivateApplicationLicenseException
        InitializeNewTrialExpired(Config, HostedCompanyInfo)
        MsgLog(Config, String.Format("Error initializing license information: {0}", ex.Message), Nothing, "")
        Exit Sub
      End Try

    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: validate the response, check its status, read options, apply
    ''' trial expiry, read identity and counts, work out expiry from dates, clock and version, then
    ''' set messages. A throw from any step leaves the caller to replace the partial state with the
    ''' fallback.
    ''' </summary>
    Private Sub Initialize(ByVal Config As ApplicationConfiguration, ByVal HostedCompanyInfo As ApplicationLicense.HostedCompanyInformation, ByVal LicenseSummary As String, ByVal LicenseNavigator As XPathNavigator)

      Dim objOptions As XPathNodeIterator
      Dim dtTemp As DateTime
      Dim dtNow As DateTime
      Dim strStatus As String
      Dim lOptionNum As LicenseOption
      Dim ex As Exception
      Dim blnTrialExpired As Boolean

      Clear()
      ' The Trial flag is read before validation because the validation takes it as an argument,
      ' together with the hosted machine ID.
      If Not ApplicationLicense.ValidateResponse(Config, LicenseSummary, LicenseNavigator, "", HostedCompanyInfo.MachineID, CBoolean(GetXPathValue(LicenseNavigator, "/Response/Result/Trial", Nothing), False, False), Nothing) Then
        MsgLog(Config, "Could not validate license response", Nothing, "")
        InitializeNewTrialExpired(Config, HostedCompanyInfo)
        Exit Sub
      End If

      strStatus = GetXPathValue(LicenseNavigator, "/Response/Status", Nothing)

      ' A non-success status keeps the service's message so it can be shown after the fallback is
      ' applied.
      If strStatus <> "Success" Then
        InitializeNewTrialExpired(Config, HostedCompanyInfo)
        m_Message = GetXPathValue(LicenseNavigator, "/Response/Result/Message", Nothing)
        MsgLog(Config, String.Format("Received status {0} from license service: {1}", strStatus, m_Message), Nothing, "")
        Exit Sub
      End If

      ' Local time stays in use unless some date element below makes a server time fetch
      ' necessary.
      dtNow = Now

      ' Unknown option names give 0 and are skipped. A value beyond the bit array's length makes
      ' the indexer throw, which is rethrown as an invalid-license exception.
      objOptions = LicenseNavigator.Select("/Response/Result/Options/Option")
      While (objOptions.MoveNext())
        Try
          lOptionNum = ApplicationLicenseInformation.ParseLicenseBit(objOptions.Current.Value)
          If lOptionNum <> 0 Then
            m_LicenseBits(lOptionNum - 1) = True
          End If
        Catch ex
          Throw New ACCTivateApplicationLicenseException("License is invalid", &HA0000004)
        End Try
      End While

      m_Trial = CBoolean(GetXPathValue(LicenseNavigator, "/Response/Result/Trial", Nothing), False, False)
      ' For trials, GetSignature reports through its third argument whether the trial has expired.
      ' If it has, every granted option is dropped and only the trial set remains.
      If m_Trial Then
        ApplicationLicense.GetSignature(LicenseNavigator, True, blnTrialExpired)
        If blnTrialExpired Then
          m_LicenseBits.SetAll(False)
          ApplyBits(TRIAL_OPTIONS)
        End If
      End If

      ' A missing or malformed GUID is fatal only for non-trial licenses; trials carry on without
      ' one.
      If Not GuidTryParse(GetXPathValue(LicenseNavigator, "/Response/Result/GUIDRegistration", Nothing), m_GUIDRegistration) Then
        If Not m_Trial Then
          Throw New ACCTivateApplicationLicenseException("Invalid license format.", &HA0000004)
        End If
      End If
      m_Deactivated = CBoolean(GetXPathValue(LicenseNavigator, "/Response/Result/Deactivated", Nothing), False, False)
      m_LoginID = GetXPathValue(LicenseNavigator, "/Response/Result/LoginID", Nothing)
      m_MachineID = GetXPathValue(LicenseNavigator, "/Response/Result/MachineID", Nothing)
      ' Each count element is required. A missing or non-integer value throws, and the
      ' constructors turn that into the fallback state.
      If Not Integer.TryParse(GetXPathValue(LicenseNavigator, "/Response/Result/Counter", Nothing), m_Counter) Then
        Throw New ACCTivateApplicationLicenseException("Invalid license format.", &HA0000004)
      End If
      If Not Integer.TryParse(GetXPathValue(LicenseNavigator, "/Response/Result/DesktopUserCount", Nothing), m_DesktopUserCount) Then
        Throw New ACCTivateApplicationLicenseException("Invalid license format.", &HA0000004)
      End If
      If Not Integer.TryParse(GetXPathValue(LicenseNavigator, "/Response/Result/MobileDeviceCount", Nothing), m_MobileDeviceCount) Then
        Throw New ACCTivateApplicationLicenseException("Invalid license format.", &HA0000004)
      End If
      If Not Integer.TryParse(GetXPathValue(LicenseNavigator, "/Response/Result/EDIPartnerCount", Nothing), m_EDIPartnerCount) Then
        Throw New ACCTivateApplicationLicenseException("Invalid license format.", &HA0000004)
      End If
      If Not Integer.TryParse(GetXPathValue(LicenseNavigator, "/Response/Result/WebStoreCount", Nothing), m_WebStoreCount) Then
        Throw New ACCTivateApplicationLicenseException("Invalid license format.", &HA0000004)
      End If

      ' A missing or unparsable date leaves the field Nothing.
      If TryParseDate(GetXPathValue(LicenseNavigator, "/Response/Result/StartDate", Nothing), "", Globalization.CultureInfo.InvariantCulture, dtTemp) Then m_StartDate = dtTemp Else m_StartDate = Nothing
      If TryParseDate(GetXPathValue(LicenseNavigator, "/Response/Result/GracePeriodStartDate", Nothing), "", Globalization.CultureInfo.InvariantCulture, dtTemp) Then m_GracePeriodStartDate = dtTemp Else m_GracePeriodStartDate = Nothing
      If TryParseDate(GetXPathValue(LicenseNavigator, "/Response/Result/ExpirationDate", Nothing), "", Globalization.CultureInfo.InvariantCulture, dtTemp) Then m_ExpirationDate = dtTemp Else m_ExpirationDate = Nothing
      ' Server time is fetched only when at least one date must be compared. This is a network
      ' call that falls back to local time on failure.
      If m_ExpirationDate IsNot Nothing Or m_StartDate IsNot Nothing Or m_GracePeriodStartDate IsNot Nothing Then dtNow = GetCurrentTime(Config)
      ' Both dates are required: strictly after the grace start and no later than expiration.
      If m_GracePeriodStartDate IsNot Nothing AndAlso dtNow > m_GracePeriodStartDate AndAlso m_ExpirationDate IsNot Nothing AndAlso dtNow <= m_ExpirationDate Then m_InGracePeriod = True
      If m_ExpirationDate IsNot Nothing Then
        m_Expired = (dtNow > m_ExpirationDate)
        m_Restriction = TrialRestriction.Time
        ' TimeSpan.Days truncates, so an expiration 3 days 20 hours ahead gives 3.
        m_TrialCount = If(m_Expired, 0, m_ExpirationDate.Value.Subtract(dtNow).Days)
        If m_Expired Then MsgLog(Config, String.Format("Trial expiration date {0:u} reached", m_ExpirationDate.Value), Nothing, "")
      ElseIf m_Trial Then
        m_Expired = True
        m_Restriction = TrialRestriction.Time
        m_TrialCount = 0
        MsgLog(Config, "Trial expired, undefined expiration date", Nothing, "")
      Else
        m_Expired = False
        m_Restriction = TrialRestriction.None
      End If
      ' Days of 1 or more means the start is at least 24 hours in the future. A start 23 hours
      ' ahead gives 0 and is tolerated.
      If m_StartDate IsNot Nothing AndAlso m_StartDate.Value.Subtract(dtNow).Days >= 1 Then
        m_Expired = True
        m_Restriction = TrialRestriction.Time
        m_TrialCount = 0
        MsgLog(Config, String.Format("Current date is earlier than license start date {0:u}", m_StartDate.Value), Nothing, "")
      End If

      m_LicensedTo = GetXPathValue(LicenseNavigator, "/Response/Result/LicensedTo", Nothing)
      m_RegisteredBy = GetXPathValue(LicenseNavigator, "/Response/Result/RegisteredBy", Nothing)
      m_Message = GetXPathValue(LicenseNavigator, "/Response/Result/Message", Nothing)
      m_LatestAllowedVersion = GetXPathValue(LicenseNavigator, "/Response/Result/LatestAllowedVersion", Nothing)
      If m_LatestAllowedVersion = "" Then m_LatestAllowedVersion = "any"
      ' The response's own Now becomes the timestamp; if it does not parse, the current time is
      ' used, which makes the check below a no-op.
      If TryParseDate(GetXPathValue(LicenseNavigator, "/Response/Now", Nothing), "", Globalization.CultureInfo.InvariantCulture, dtTemp) Then m_Timestamp = dtTemp Else m_Timestamp = dtNow

      ' Days of -1 or less means the current time is at least a full day before the response's
      ' timestamp. Such a license is forced expired.
      If dtNow.Subtract(m_Timestamp).Days <= -1 Then
        m_Expired = True
        m_Restriction = TrialRestriction.Time
        m_TrialCount = 0
        MsgLog(Config, String.Format("Current date is earlier than license retrieval date {0:u}", m_Timestamp), Nothing, "")
      End If

      ' Compares the first three version components. For example, a licensed "5.1" against a
      ' running "5.2.0" gives 1 - 2 = -1, which expires the license. This branch's messages take
      ' precedence over the trial and expiry messages below.
      If m_LatestAllowedVersion <> "any" AndAlso VersionCompare(m_LatestAllowedVersion, Config.GetApplicationVersion, 3) < 0 Then
        m_Expired = True
        m_Restriction = TrialRestriction.Time
        m_TrialCount = 0
        m_LongTrialMessage = $"You have installed Acctivate version {Config.GetApplicationVersion}, but the latest version you are licensed to run is {m_LatestAllowedVersion}."
        m_ShortTrialMessage = "Not licensed for this version"
        m_LongTrialMessagePriority = MessagePriority.Critical
        MsgLog(Config, $"Running version {Config.GetApplicationVersion}, but only licensed to run {m_LatestAllowedVersion}", Nothing, "")
      ElseIf m_Trial Then

        ' Trials get only a short message here; the long message keeps whatever it held before.
        If m_Expired Then
          m_ShortTrialMessage = "Trial has expired"
        ElseIf m_Restriction = TrialRestriction.Time Then
          ' A count of 1 gives "1 day remaining in trial period", and 5 gives "5 days ...".
          m_ShortTrialMessage = m_TrialCount & " day" & If(m_TrialCount = 1, "", "s") & " remaining in trial period"
        ElseIf m_Restriction = TrialRestriction.Runs Then
          m_ShortTrialMessage = m_TrialCount & " runs remaining in trial"
        End If

      ElseIf m_Expired Then

        ' A non-trial license that expired by date, start date, clock or version.
        m_LongTrialMessage = "Your " & Config.ProductTitle & " license has expired." & vbCrLf & vbCrLf & Config.RegistrationInstructions
        ' The wording depends on whether the Trial option bit is granted.
        If IsAuthorized(LicenseOption.Trial) Then
          m_ShortTrialMessage = "Trial has expired"
        Else
          m_ShortTrialMessage = "License has expired"
        End If
        m_LongTrialMessagePriority = MessagePriority.Critical

      ElseIf m_InGracePeriod OrElse m_ExpirationDate IsNot Nothing AndAlso m_GracePeriodStartDate Is Nothing AndAlso m_TrialCount <= 10 Then

        ' Reached during the grace period, or with no grace start date when ten or fewer days
        ' remain; AndAlso binds tighter than OrElse, so the ten-day test applies only to the
        ' second case. For example, an expiration 7 days ahead with no grace date produces "will
        ' expire within 7 days".
        m_LongTrialMessage = "Your " & Config.ProductTitle & " license " & If(m_Deactivated, "has been transferred to another server and this installation ", "") & "will expire within " & m_TrialCount & " day" & If(m_TrialCount = 1, "", "s") & ".  Failure to obtain an updated license will render " & Config.ProductTitle & " inoperable." & vbCrLf & vbCrLf
        m_LongTrialMessage = m_LongTrialMessage & Config.RegistrationInstructions
        m_LongTrialMessagePriority = MessagePriority.Warning

      End If

      ' Set only after every check finishes, so an expired license still reports Licensed. The
      ' early exits above leave it False through the fallback.
      m_Licensed = True

    End Sub

    Private Shared Function VersionCompare(ByVal v1 As String, ByVal v2 As String, ByVal ComponentCount As Integer) As Integer
      Dim v1Components() As String = v1.Split(".")
      Dim v2Components() As String = v2.Split(".")
      Dim I As Integer

      ReDim Preserve v1Components(ComponentCount - 1)
      ReDim Preserve v2Components(ComponentCount - 1)

      For I = 0 To ComponentCount - 1
        Dim num1 As Integer = 0
        Dim num2 As Integer = 0
        Dim diff As Integer

        Integer.TryParse(v1Components(I), num1)
        Integer.TryParse(v2Components(I), num2)
        diff = num1 - num2
        If diff <> 0 Then Return diff
      Next
      Return 0
    End Function

    ''' <summary>
    ''' Single-option form; wraps the bit in a one-element array.
    ''' </summary>
    Private Sub SetOrClearBit(ByVal CommandLine As String, ByVal OptionName As String, ByVal Bit As LicenseOption)
      SetOrClearBit(CommandLine, OptionName, {Bit})
    End Sub
    ''' <summary>
    ''' Only the exact strings "0" and "1" change anything; any other value, including none, leaves
    ''' the bits alone.
    ''' </summary>
    Private Sub SetOrClearBit(ByVal CommandLine As String, ByVal OptionName As String, ByVal Bits() As LicenseOption)
      Dim value As String

      value = GetCommandArg(OptionName, CommandLine)
      Select Case value
        Case "0"
          RemoveBits(Bits)
        Case "1"
          ApplyBits(Bits)
      End Select

    End Sub

    ''' <summary>
    ''' Option N sets index N-1. Option 0 or a value beyond the array's length throws
    ''' ArgumentOutOfRangeException, and a repeated option just sets the same bit again.
    ''' </summary>
    Private Sub ApplyBits(ByVal Bits() As LicenseOption)
      For Each LicenseBit As LicenseOption In Bits
        m_LicenseBits(LicenseBit - 1) = True
      Next
    End Sub
    ''' <summary>
    ''' Same indexing and bounds as ApplyBits, clearing instead of setting.
    ''' </summary>
    Private Sub RemoveBits(ByVal Bits() As LicenseOption)
      For Each LicenseBit As LicenseOption In Bits
        m_LicenseBits(LicenseBit - 1) = False
      Next
    End Sub

    ''' <summary>
    ''' Returning Nothing is the usual answer for IXmlSerializable implementations.
    ''' </summary>
    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
      Return Nothing
    End Function

    ''' <summary>
    ''' An empty element reads nothing and leaves the current state as it was. The grace-period flag
    ''' and grace start date are not assigned here, so they keep whatever the instance already held.
    ''' </summary>
    Public Sub ReadXml(Reader As System.Xml.XmlReader) Implements IXmlSerializable.ReadXml

      Dim Serializer As New XmlSerializer(GetType(ApplicationLicenseInformationSerializable))
      Dim Empty As Boolean = Reader.IsEmptyElement
      Dim ALISerializable As ApplicationLicenseInformationSerializable

      If Not Empty Then
        ' Consumes the wrapper's start tag so the serializer is positioned on the companion
        ' element.
        Reader.ReadStartElement()
        ALISerializable = Serializer.Deserialize(Reader)
        m_Timestamp = ALISerializable.Timestamp
        m_Licensed = ALISerializable.Licensed
        m_Trial = ALISerializable.Trial
        m_Expired = ALISerializable.Expired
        m_Deactivated = ALISerializable.Deactivated
        ' Rebuilds the bits from the hex string, so their count becomes a multiple of 32.
        SetLicOptions(ALISerializable.LicenseBits)

        m_ShortTrialMessage = ALISerializable.ShortTrialMessage
        m_LongTrialMessage = ALISerializable.LongTrialMessage
        m_LongTrialMessagePriority = ALISerializable.LongTrialMessagePriority
        m_Restriction = ALISerializable.Restriction
        m_TrialCount = ALISerializable.TrialCount

        m_DesktopUserCount = ALISerializable.DesktopUserCount
        m_MobileDeviceCount = ALISerializable.MobileDeviceCount
        m_EDIPartnerCount = ALISerializable.EDIPartnerCount
        m_WebStoreCount = ALISerializable.WebStoreCount
        m_StartDate = ALISerializable.StartDate
        m_ExpirationDate = ALISerializable.ExpirationDate

        m_LicensedTo = ALISerializable.LicensedTo
        m_RegisteredBy = ALISerializable.RegisteredBy
        m_Message = ALISerializable.Message
        ' A blank version is read back as the "any" sentinel.
        m_LatestAllowedVersion = If(ALISerializable.LatestAllowedVersion = "", "any", ALISerializable.LatestAllowedVersion)

        m_GUIDRegistration = ALISerializable.GUIDRegistration
        m_LoginID = ALISerializable.LoginID
        m_MachineID = ALISerializable.MachineID
        m_Counter = ALISerializable.Counter

        ' Advances past the wrapper's closing tag so the outer reader continues at the next node.
        Reader.Read()
      End If

    End Sub

    ''' <summary>
    ''' Writes one companion object built from this instance inside the element the outer serializer
    ''' opened; ReadXml expects exactly that single child.
    ''' </summary>
    Public Sub WriteXml(Writer As System.Xml.XmlWriter) Implements IXmlSerializable.WriteXml

      Dim Serializer As New XmlSerializer(GetType(ApplicationLicenseInformationSerializable))

      Serializer.Serialize(Writer, New ApplicationLicenseInformationSerializable(Me))

    End Sub

  End Class

End Namespace
