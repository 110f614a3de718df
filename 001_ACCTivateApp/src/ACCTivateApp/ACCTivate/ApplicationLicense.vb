Imports System.Xml
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Text
Imports System.IO

Imports ACCTivateApp.ACCTivate.ApplicationLicense.HostedCompanyInformation
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Keeps the current license for one Application and talks to the registration server. CheckLicense
''' is the hub: it reads the encrypted license row through HostedCompanyInformation and registers
''' when credentials allow. It refreshes from the server at most daily unless forced or expired,
''' then saves the counter and summary back. Register, Unregister and the shared offline helpers
''' (GetRegistrationRequest, ApplyRegistration) write that same row. All server responses pass
''' through ValidateResponse before anything in them is trusted.
''' </summary>
Friend Class ApplicationLicense
    ''' <summary>
    ''' Base address for every online request; Register, Unregister and the license refresh append a
    ''' Request=... query string, and GetRegistrationRequest embeds the same URL inside the offline
    ''' request file.
    ''' </summary>
    Friend Const RegistrationUrl As String = "https://registration.example/reg.aspx"

    ''' <summary>
    ''' Shared cache behind the RSAParameters property; filled on first read and reused by every
    ''' instance afterwards.
    ''' </summary>
    Private Shared m_RSAParameters As Security.Cryptography.RSAParameters
    Private Shared m_RSAParametersInitialized As Boolean

    Private Application As Application

    ''' <summary>
    ''' When True, CheckLicense never touches the database or the server and installs the license
    ''' from NewInsecure instead; set once in the constructor.
    ''' </summary>
    Friend INSECURE As Boolean = False

#If 1 Then
    Const MAX_TRIES As Integer = 6
    Dim TriesLeft As Integer = MAX_TRIES
    Dim LastCheckTime As DateTime
#End If

    ''' <summary>
    ''' The license object every delegating property reads. CheckLicense, Register and Unregister
    ''' replace it. It is assigned before CheckLicense runs, so it is never Nothing once
    ''' construction finishes.
    ''' </summary>
    Private LicenseInfo As ApplicationLicenseInformation

    Private m_ErrorNumber As Integer
    Private m_ErrorMessage As String

    Const DEBUG As Boolean = False

    ''' <summary>
    ''' Indexed by a LicenseOption value minus one in GetLicenseOptionName, so the order here must
    ''' follow the enum numbering; for example, value 3 reads index 2, "Inventory Management".
    ''' </summary>
    Private Shared LicenseOptionDescription As String() = New String() {
        "Additional Company",
        "Customer Management",
        "Inventory Management",
        "Purchasing Management",
        "Sales Order Management",
        "Location Tracking",
        "Custom / Process Manufacturing",
        "Custom Kitting",
        "Shipping Workstation",
        "Lot / Serial Inventory",
        "Customer Self Service",
        "Web Store Integration",
        "Job Management",
        "Business Activity Tracking",
        "Purchasing Wizard",
        "Inventory Barcoding",
        "Kitting",
        "Time Clock",
        "Business Activity Scheduling",
        "Mobile Inventory Receipts",
        "Mobile Order Picking",
        "Mobile Inventory Management",
        "Mobile Sales Orders",
        "Business Activity Billing",
        "EDI Sales",
        "Packaging Manager",
        "Mobile Route Delivery",
        "QB Enterprise",
        "Microsoft SQL Server (Standard)",
        "Microsoft SQL Server (Desktop)",
        "Landed Cost",
        "Temporary License",
        "EDI Warehousing",
        "Assortments",
        "",
        "",
        "SmartVault Integration",
        "AvaTax Integration",
        "Track & Trace"
    }

    ''' <summary>
    ''' Resets ErrCode to 0 and ErrString to an empty string.
    ''' </summary>
    Public Sub ClearError()
        m_ErrorNumber = 0
        m_ErrorMessage = ""
    End Sub

    '''' <summary>
    '''' Initialize with registration information stored in master table on disk.
    '''' </summary>
    Public Sub New(Application As Application, ByVal AllocateApplicationLicense As ENAllocApplicationLicense)
        ' Stored first because CheckLicense and Register read Application.Configuration for every
        ' database and server call.
        Me.Application = Application

        Dim arg As String
        Dim HostedCompany As ApplicationLicense.HostedCompanyInformation = Nothing

        ' A nonzero value after the /^ switch, or a caller that asks for NO_LICENSE_ALLOCATION,
        ' puts the instance in INSECURE mode.
        arg = GetCommandArg("/^", Application.Configuration.CommandLine)
        INSECURE = CDec2(arg, 0) <> 0 OrElse AllocateApplicationLicense = ENAllocApplicationLicense.NO_LICENSE_ALLOCATION

        ' HostedCompanyInformation opens the master database, so it is built only when the
        ' database-backed path will be used; in INSECURE mode Nothing is passed on.
        If Not INSECURE Then
            HostedCompany = New ApplicationLicense.HostedCompanyInformation(Application.Configuration)
        End If
        ' Starts from a trial-expired license so LicenseInfo holds an object before CheckLicense
        ' decides what the real license is.
        LicenseInfo = ApplicationLicenseInformation.NewTrialExpired(Application.Configuration, HostedCompany, "", "")

        ' ForceCheck is False, so at startup a failed or unreadable server call is only logged.
        ' Revoked, unregistered, elsewhere-registered or missing-license answers still throw out
        ' of the constructor.
        CheckLicense(False, AllocateApplicationLicense)
    End Sub

    ''' <summary>
    ''' Public RSA key of the registration server, built once from a fixed exponent of 65537
    ''' ({1,0,1} big-endian) and a fixed modulus. It is used to verify response signatures and to
    ''' encrypt the offline registration request.
    ''' </summary>
    Private Shared ReadOnly Property RSAParameters As Security.Cryptography.RSAParameters
        Get
            If Not m_RSAParametersInitialized Then
                m_RSAParameters.Exponent = New Byte() {1, 0, 1}
                ' Registration server RSA public key modulus goes here
                m_RSAParameters.Modulus = New Byte() {&H0}
                m_RSAParametersInitialized = True
            End If
            Return m_RSAParameters
        End Get
    End Property

    ''' <summary>
    ''' With LocalKey False, Value is encoded as UTF-8 without a BOM and checked against the Base64
    ''' Signature using RSA with SHA-1. Badly formed Base64 throws FormatException instead of
    ''' returning False.
    ''' </summary>
    Private Shared Function ValidateSignature(ByVal Value As String, ByVal Signature As String, LocalKey As Boolean) As Boolean
        If LocalKey = False Then
            Dim UTF8 As New System.Text.UTF8Encoding(False, False)
            Dim b As String = ""
            Dim bytes() As Byte = UTF8.GetBytes(Value)

            Using sign As New Security.Cryptography.RSACryptoServiceProvider
                sign.ImportParameters(RSAParameters)
                Return sign.VerifyData(bytes, New Security.Cryptography.SHA1CryptoServiceProvider, Convert.FromBase64String(Signature))
            End Using
        Else
            ' The local path has no cryptography of its own: the signature must equal
            ' GenerateLocalSignature(Value), ignoring case.
            If String.Equals(Signature, ApplicationLicenseInformation.GenerateLocalSignature(Value), StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Hybrid encryption. A fresh AES-256-CBC key and IV are each wrapped with RSA PKCS#1 v1.5
    ''' padding (the False argument). The output is Base64 of [4-byte key length][wrapped
    ''' key][4-byte IV length][wrapped IV][AES ciphertext]. DecryptRSA reads this layout back.
    ''' </summary>
    Private Shared Function EncryptRSA(ByVal RSA As RSACryptoServiceProvider, ByVal Value As String) As String
        Dim AES As RijndaelManaged
        AES = New RijndaelManaged()
        Dim Key As Byte()
        Dim IV As Byte()
        Dim EncryptedKey As Byte()
        Dim EncryptedIV As Byte()
        Dim Data As Byte()
        Dim EncryptedData As Byte()
        Dim Result As New List(Of Byte)

        Data = System.Text.Encoding.UTF8.GetBytes(Value)
        AES.Mode = CipherMode.CBC
        ' Setting KeySize makes the provider produce a new 256-bit key, which is what the next
        ' line reads.
        AES.KeySize = 256

        Key = AES.Key
        IV = AES.IV
        EncryptedKey = RSA.Encrypt(Key, False)
        EncryptedIV = RSA.Encrypt(IV, False)
        EncryptedData = AES.CreateEncryptor().TransformFinalBlock(Data, 0, Data.Length)

        ' Lengths are written with BitConverter, so they use the machine byte order; DecryptRSA
        ' reads them with BitConverter too. With a 2048-bit RSA key, each wrapped block is 256
        ' bytes.
        Result.AddRange(BitConverter.GetBytes(EncryptedKey.Length))
        Result.AddRange(EncryptedKey)
        Result.AddRange(BitConverter.GetBytes(EncryptedIV.Length))
        Result.AddRange(EncryptedIV)
        Result.AddRange(EncryptedData)
        Return Convert.ToBase64String(Result.ToArray)
    End Function

    ''' <summary>
    ''' Reverses EncryptRSA. The wrapped key starts at offset 4 and the IV length sits at 4 + key
    ''' size. The wrapped IV starts at 8 + key size, and the ciphertext follows at 8 + key size + IV
    ''' size. With 256-byte wrapped blocks, the IV length is at 260, the IV at 264 and the data at
    ''' 520.
    ''' </summary>
    Private Shared Function DecryptRSA(ByVal RSA As RSACryptoServiceProvider, ByVal Value As String) As String
        Dim Decryptor As RijndaelManaged
        Decryptor = New RijndaelManaged()
        Dim Source As Byte()
        Dim Key As Byte()
        Dim IV As Byte()
        Dim Data As Byte()
        Dim EncryptedKeySize As Integer
        Dim EncryptedIVSize As Integer
        Dim ResultList As New List(Of Byte)

        Source = Convert.FromBase64String(Value)
        EncryptedKeySize = BitConverter.ToInt32(Source, 0)
        ' Rejects zero or negative lengths before ReDim, which would otherwise fail on a size of
        ' -1 or less.
        If EncryptedKeySize + 4 > Value.Length Or EncryptedKeySize <= 0 Then Throw New ACCTivateException("Invalid")

        ReDim Key(EncryptedKeySize - 1)
        Array.ConstrainedCopy(Source, 4, Key, 0, EncryptedKeySize)
        EncryptedIVSize = BitConverter.ToInt32(Source, EncryptedKeySize + 4)
        If EncryptedIVSize + EncryptedKeySize + 8 > Value.Length Or EncryptedIVSize <= 0 Then Throw New ACCTivateException("Invalid")

        ReDim IV(EncryptedIVSize - 1)
        Array.ConstrainedCopy(Source, 8 + EncryptedKeySize, IV, 0, EncryptedIVSize)
        Decryptor.Mode = Security.Cryptography.CipherMode.CBC

        ' The RSA object must hold the private key for these two unwraps; the AES key size follows
        ' from the length of the unwrapped key.
        Decryptor.Key = RSA.Decrypt(Key, False)
        Decryptor.IV = RSA.Decrypt(IV, False)

        Data = Decryptor.CreateDecryptor().TransformFinalBlock(Source, 8 + EncryptedKeySize + EncryptedIVSize, Source.Length - 8 - EncryptedKeySize - EncryptedIVSize)
        Return Text.Encoding.UTF8.GetString(Data)
    End Function

    ''' <summary>
    ''' Replaces Element in place with a W3C XML Encryption EncryptedData element. Its content is
    ''' encrypted with a new AES-256-CBC key, and that key is wrapped with RSA-OAEP (the True
    ''' argument) for the given public key. The wrapped key travels in a KeyInfo EncryptedKey clause
    ''' named "Primary".
    ''' </summary>
    Private Shared Sub EncryptXMLElement(RSAParameters As System.Security.Cryptography.RSAParameters, Element As XmlElement)
        Dim eXml As EncryptedXml = New EncryptedXml
        Dim Encrypted As EncryptedData = New EncryptedData()
        Dim Cipher As System.Security.Cryptography.Xml.CipherData = New System.Security.Cryptography.Xml.CipherData()
        Dim CipherKey As System.Security.Cryptography.Xml.CipherData = New System.Security.Cryptography.Xml.CipherData()
        Dim RIJ As RijndaelManaged = New Security.Cryptography.RijndaelManaged
        Dim Key As Security.Cryptography.AesCryptoServiceProvider = New Security.Cryptography.AesCryptoServiceProvider()
        Dim EncryptedSessionKey As EncryptedKey = New EncryptedKey()
        Dim Keyname As KeyInfoName = New KeyInfoName()

        Encrypted.Type = "http://www.w3.org/2001/04/xmlenc#Element"

        RIJ.KeySize = 256

        Encrypted.EncryptionMethod = New Security.Cryptography.Xml.EncryptionMethod("http://www.w3.org/2001/04/xmlenc#aes256-cbc")

        Encrypted.CipherData = Cipher
        Using RSAX As RSACryptoServiceProvider = New RSACryptoServiceProvider()
            RSAX.ImportParameters(RSAParameters)

            EncryptedSessionKey.CipherData = New CipherData(EncryptedXml.EncryptKey(RIJ.Key, RSAX, True))
            EncryptedSessionKey.EncryptionMethod = New EncryptionMethod("http://www.w3.org/2001/04/xmlenc#rsa-oaep-mgf1p")

            CipherKey.CipherValue = EncryptedXml.EncryptKey(RIJ.Key, RSAX, True)
            Cipher.CipherValue = eXml.EncryptData(Element, RIJ, False)

            Encrypted.KeyInfo.AddClause(New KeyInfoEncryptedKey(EncryptedSessionKey))
            ' The name "Primary" is the lookup key that DecryptXMLDocument registers with
            ' AddKeyNameMapping; both sides must use the same string.
            Keyname.Value = "Primary"
            EncryptedSessionKey.KeyInfo.AddClause(Keyname)
        End Using

        ' False replaces the whole element, tag included, not just its content, which matches the
        ' #Element type set above.
        EncryptedXml.ReplaceElement(Element, Encrypted, False)
    End Sub

    ''' <summary>
    ''' Decrypts every EncryptedData in Document in place. It maps the key name "Primary" to an RSA
    ''' key built from the given parameters, so those parameters must include the private part.
    ''' </summary>
    Private Sub DecryptXMLDocument(RSAParameters As Security.Cryptography.RSAParameters, Document As XmlDocument)
        Dim eXml As EncryptedXml
        eXml = New EncryptedXml(Document)

        Using RSAX As New Security.Cryptography.RSACryptoServiceProvider
            RSAX.ImportParameters(RSAParameters)

            eXml.AddKeyNameMapping("Primary", RSAX)
            eXml.DecryptDocument()
        End Using
    End Sub

    ''' <summary>
    ''' Prefers the LocalSignature attribute on the Response root and reports LocalKey True. It
    ''' falls back to the Signature attribute, with LocalKey False, when that attribute is empty or
    ''' local keys are not allowed. Each call in this class passes AllowLocalKey False.
    ''' </summary>
    Friend Shared Function GetSignature(ByVal XmlDoc As XPathNavigator, AllowLocalKey As Boolean, ByRef LocalKey As Boolean) As String
        Dim Signature As String

        Signature = GetXPathValue(XmlDoc, "/Response/@LocalSignature", Nothing)
        LocalKey = True

        If Signature = "" OrElse AllowLocalKey = False Then
            Signature = GetXPathValue(XmlDoc, "/Response/@Signature", Nothing)
            LocalKey = False
        End If
        Return Signature
    End Function

    ''' <summary>
    ''' Accepts a server response only if all of these hold. An expected RequestID must match. On
    ''' Success, an expected MachineID must match. The signature must cover the inner XML. On
    ''' Success with a previous timestamp, Response/Now must parse and not be earlier than that
    ''' timestamp. Each failure is logged with a distinct numbered message and returns False, never
    ''' throws.
    ''' </summary>
    Friend Shared Function ValidateResponse(LogState As ILogHeader, Xml As String, ByVal XmlDoc As XPathNavigator, ByVal ExpectedRequestID As String, ByVal ExpectedMachineID As String, AllowLocalKey As Boolean, PreviousLicenseTimestamp As DateTime?) As Boolean
        Dim Status As String = GetXPathValue(XmlDoc, "/Response/Status", Nothing)
        Dim Signature As String
        Dim RequestID As String = GetXPathValue(XmlDoc, "/Response/RequestID", Nothing)
        Dim MachineID As String
        Dim LicenseData As String
        Dim HeaderSig As String

        Dim XMLDeclarationLength As Integer
        Dim LocalKey As Boolean

        ' An empty ExpectedRequestID turns this check off; ApplyRegistration relies on that
        ' because offline requests carry no request ID.
        If ExpectedRequestID <> "" And RequestID <> ExpectedRequestID Then
            ErrorLog.MsgLog(LogState, "ValidateResponse error 1", Nothing, "")
            Return False
        End If

        ' The machine check applies only to Success responses, because failure responses may carry
        ' no Result/MachineID.
        If Status = "Success" Then
            MachineID = GetXPathValue(XmlDoc, "/Response/Result/MachineID", Nothing)
            If ExpectedMachineID <> "" And MachineID <> ExpectedMachineID Then
                ErrorLog.MsgLog(LogState, "ValidateResponse error 2", Nothing, "")
                Return False
            End If
        End If

        Signature = GetSignature(XmlDoc, AllowLocalKey, LocalKey)

        LicenseData = ""
        HeaderSig = ""
        ' The signed text is taken from the raw string, not the parsed document, so only these
        ' three exact openings are recognised. Any other prefix, or a missing closing tag, leaves
        ' LicenseData empty and the signature is then checked against an empty string.
        If Xml.StartsWith("<?xml version=""1.0"" encoding=""UTF-8""?><Response") Then
            HeaderSig = "<?xml version=""1.0"" encoding=""UTF-8""?><Response"
        ElseIf Xml.StartsWith("<?xml version=""1.0""?><Response") Then
            HeaderSig = "<?xml version=""1.0""?><Response"
        ElseIf Xml.StartsWith("<Response") Then
            HeaderSig = "<Response"
        End If
        If HeaderSig <> "" And Xml.EndsWith("</Response>") Then
            ' Finds the first "<" after the root's opening tag, which is the first child element,
            ' and adds one because Mid is 1-based. For "<Response a='x'><S>1</S></Response>" (35
            ' chars), IndexOf gives 16, the start is 17, and the length is 35-17+1-11 = 8, giving
            ' "<S>1</S>". The root's attributes, where the signature lives, are outside the signed
            ' text.
            XMLDeclarationLength = Xml.IndexOf("<", Len(HeaderSig)) + 1
            LicenseData = Mid(Xml, XMLDeclarationLength, Len(Xml) - XMLDeclarationLength + 1 - Len("</Response>"))
        End If
        If Not ValidateSignature(LicenseData, Signature, LocalKey) Then
            ErrorLog.MsgLog(LogState, "ValidateResponse error 3", Nothing, "")
            Return False
        End If

        ' Guards against replaying an older signed license. ApplyRegistration passes
        ' DateTime.MinValue for a trial, so any parsable date passes then.
        If Status = "Success" AndAlso PreviousLicenseTimestamp.HasValue Then
            Dim LicenseDate As DateTime
            Dim Timestamp As String = GetXPathValue(XmlDoc, "/Response/Now", Nothing)
            If Not TryParseDate(Timestamp, "", System.Globalization.CultureInfo.InvariantCulture, LicenseDate) Then
                ErrorLog.MsgLog(LogState, "ValidateResponse error 4", Nothing, "")
                Return False
            End If
            If LicenseDate < PreviousLicenseTimestamp Then
                ErrorLog.MsgLog(LogState, "ValidateResponse error 5", Nothing, "")
                Return False
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Clears the license object's contents; the instance keeps the same LicenseInfo reference.
    ''' </summary>
    Public Sub Close()
        If LicenseInfo IsNot Nothing Then LicenseInfo.Clear()
    End Sub

    ''' <summary>
    ''' Decides and installs the current license. INSECURE short-circuits everything. Otherwise it
    ''' registers when nothing is stored and support credentials exist, and loads the stored
    ''' summary. It refreshes that summary from the server when due, persisting the counter after
    ''' every attempt. Finally it falls back to a stored trial-expired license when nothing usable
    ''' remains or FORCE_ALLOCATION_IF_NONE was requested.
    ''' </summary>
    Private Sub CheckLicense(ForceCheck As Boolean, ByVal AllocateApplicationLicense As ENAllocApplicationLicense)
        Dim Errormsg As String

        If INSECURE Then
            LicenseInfo = ApplicationLicenseInformation.NewInsecure(Application.Configuration)
            Return
        End If

        Dim HostedCompany As New ApplicationLicense.HostedCompanyInformation(Application.Configuration)
        ' With FORCE_ALLOCATION_IF_NONE the whole server path is skipped and the final block
        ' always runs, replacing any stored summary with a trial-expired one.
        If AllocateApplicationLicense <> ENAllocApplicationLicense.FORCE_ALLOCATION_IF_NONE Then
            Dim rpc As XmlRpc
            Dim LicenseSummary As String
            Dim RequestID As String
            Dim XmlDoc As XPathDocument
            Dim Navigator As XPathNavigator

            rpc = New XmlRpc

            LicenseSummary = ""
            If HostedCompany.LicenseSummary = "" Then

                If Application.Configuration.GetACCTivateSupportID <> "" AndAlso Application.Configuration.GetACCTivateSupportPassword <> "" Then
                    ' Register saves its own copy of the row in its Finally, so HostedCompany is
                    ' rebuilt right after to pick up the new summary and counter. Warn is sent
                    ' unless only a trial registration was requested. A failed registration throws
                    ' out of CheckLicense.
                    Register(Application.Configuration.GetACCTivateSupportID, Application.Configuration.GetACCTivateSupportPassword, AllocateApplicationLicense <> ENAllocApplicationLicense.REGISTRATION_TRIAL_ONLY)
                    HostedCompany = New ApplicationLicense.HostedCompanyInformation(Application.Configuration)
                End If
            End If

            If HostedCompany.LicenseSummary <> "" Then

                LicenseInfo = New ApplicationLicenseInformation(Application.Configuration, HostedCompany)

                ' Refreshes only registered licenses, and only when forced, expired, or at least
                ' one whole day from the stored timestamp in either direction (Duration). For
                ' example, 30 hours apart gives Days = 1 and a check; 23 hours gives 0 and no
                ' call. A clock set back a day also triggers a check.
                If LicenseInfo.GUIDRegistration IsNot Nothing AndAlso
                   (ForceCheck = True Or
                    LicenseInfo.Expired Or
                    Now.Subtract(LicenseInfo.Timestamp).Duration.Days >= 1) Then

                    Dim Throwerror As Boolean

                    ' Forced checks turn network failures, invalid responses and unknown statuses
                    ' into exceptions; routine checks only log them. The four explicit failure
                    ' statuses below throw either way.
                    Throwerror = ForceCheck
                    Try
                        RequestID = GetGUID()
                        Try
                            Dim v As String
                            v = LicenseInfo.LoginID
                            ' Falls back to the configured support ID when the stored license has
                            ' no login ID.
                            If v = "" Then
                                v = Application.Configuration.GetACCTivateSupportID()
                            End If

                            ' The request carries the registration GUID in braces format ("B"),
                            ' the machine ID and the persisted counter. The fresh RequestID must
                            ' come back unchanged for ValidateResponse to accept the answer.
                            LicenseSummary = rpc.GetRequestReturnString(RegistrationUrl & String.Format("?Request=GetLicense&GUIDRegistration={0}&LoginID={1}&MachineID={2}&MachineName={3}&Counter={4}&RequestID={5}&Version={6}", EscapeURL(LicenseInfo.GUIDRegistration.Value.ToString("B")), EscapeURL(v), EscapeURL(HostedCompany.MachineID), EscapeURL(HostedCompany.MachineName), EscapeURL(HostedCompany.Counter), EscapeURL(RequestID), EscapeURL(GetACCTivateVersion().ToString)), "", "", False, Nothing, "", "", False, 0)
                        Catch ex As Exception
                            Errormsg = "Acctivate check license webservice call failed: " & ex.Message
                            ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                            If Throwerror = True Then
                                Throw
                            End If
                        End Try

                        If LicenseSummary <> "" Then
                            XmlDoc = XmlRpc.NewXPathDocument(LicenseSummary, False, True, Nothing)
                            Navigator = XmlDoc.CreateNavigator()
                            ' MachineID is required to match, but no previous timestamp is passed,
                            ' so refreshes are not checked for going back in time.
                            If ValidateResponse(Application, LicenseSummary, Navigator, RequestID, HostedCompany.MachineID, False, Nothing) Then
                                Dim Status As String
                                Dim Message As String

                                Status = GetXPathValue(Navigator, "/Response/Status", Nothing)
                                Message = GetXPathValue(Navigator, "/Response/Result/Message", Nothing)
                                If Status = "Success" Then
                                    Errormsg = "Webservice call to check license succeeded."

                                    Try
                                        ' If parsing throws ACCTivateApplicationLicenseException,
                                        ' the assignment never happens. LicenseInfo keeps the
                                        ' license built from the stored summary, and the stored
                                        ' summary is left unchanged.
                                        LicenseInfo = New ApplicationLicenseInformation(Application.Configuration, HostedCompany, LicenseSummary, Navigator)
                                        If LicenseInfo.Trial = True And LicenseInfo.Expired = True Then

                                            ' An expired trial answer is stored as this class's
                                            ' own trial XML rather than the raw server text.
                                            LicenseSummary = LicenseInfo.ToXML

                                        End If
                                        HostedCompany.LicenseSummary = LicenseSummary

                                    Catch ex As ACCTivateApplicationLicenseException
                                        Errormsg = "License XML from registration webservice could not be parsed: " & ex.Message & ".  Ignoring."
                                    End Try

                                    ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                                Else
                                    ' Disabled, Not registered, Registered elsewhere and License
                                    ' not found all overwrite the stored summary with a
                                    ' trial-expired license and then throw. The Finally block
                                    ' below saves that overwrite.
                                    If Status = "Disabled" Then
                                        LicenseInfo = ApplicationLicenseInformation.NewTrialExpired(Application.Configuration, HostedCompany, "", "")
                                        HostedCompany.LicenseSummary = LicenseInfo.ToXML()
                                        ErrorLog.MsgLog(Application.Configuration, "Evvobex registration webservice returned 'Disabled' status.  Unregistering.", Nothing, "")
                                        Throw New ACCTivateLicenseRevokedException("Acctivate license has been revoked.")
                                    ElseIf Status = "Not registered" Then
                                        LicenseInfo = ApplicationLicenseInformation.NewTrialExpired(Application.Configuration, HostedCompany, "", "")
                                        HostedCompany.LicenseSummary = LicenseInfo.ToXML()
                                        ErrorLog.MsgLog(Application.Configuration, "Evvobex registration webservice returned 'Not Registered' status.  Unregistering.", Nothing, "")
                                        Throw New ACCTivateLicenseCheckFailedException("Not registered.")
                                    ElseIf Status = "Registered elsewhere" Then
                                        If Message <> "" Then Message = Message + "  "
                                        LicenseInfo = ApplicationLicenseInformation.NewTrialExpired(Application.Configuration, HostedCompany, "", "")
                                        HostedCompany.LicenseSummary = LicenseInfo.ToXML()
                                        ErrorLog.MsgLog(Application.Configuration, "This installation has been disabled.  " & Message & "Unregistering.", Nothing, "")
                                        Throw New ACCTivateLicenseCheckFailedException("This installation has been disabled.  " & Message + Application.Configuration.RegistrationInstructions2)
                                    ElseIf Status = "License not found" Then
                                        If Message = "" Then
                                            Message = "Please re-register with your support login and password."
                                        End If
                                        LicenseInfo = ApplicationLicenseInformation.NewTrialExpired(Application.Configuration, HostedCompany, "", "")
                                        HostedCompany.LicenseSummary = LicenseInfo.ToXML()
                                        ErrorLog.MsgLog(Application.Configuration, "Evvobex registration webservice returned 'License not found' status.  " & Message & "  Unregistering.", Nothing, "")
                                        Throw New ACCTivateLicenseCheckFailedException("Could not validate license.  " & Message & "  " & Application.Configuration.RegistrationInstructions2)
                                    Else
                                        ErrorLog.MsgLog(Application.Configuration, String.Format("Evvobex registration webservice returned status '{0}'", Status), Nothing, "")
                                        If Throwerror = True Then
                                            Throw New ACCTivateLicenseCheckFailedException(String.Format("Unable to validate license.  Reason: {0}", Status))
                                        End If
                                    End If
                                End If
                            Else
                                If Throwerror = True Then
                                    Errormsg = "An error occurred when contacting the Evvobex registration webservice."
                                    ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                                    Throw New ACCTivateLicenseCheckFailedException(Errormsg)
                                End If
                            End If
                        Else
                            If Throwerror = True Then
                                Errormsg = "Could not contact Evvobex registration webservice."
                                ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                                Throw New ACCTivateLicenseCheckFailedException(Errormsg)
                            End If
                        End If
                    Finally
                        HostedCompany.IncrementCounter()
                        HostedCompany.Save(Application.Configuration)
                    End Try

                End If
            End If
        End If

        ' Covers an empty stored summary (no registration, or a Generation value that failed to
        ' decrypt) and the forced allocation case. The counter is reseeded with a non-negative
        ' random value before saving.
        If HostedCompany.LicenseSummary = "" OrElse AllocateApplicationLicense = ENAllocApplicationLicense.FORCE_ALLOCATION_IF_NONE Then
            LicenseInfo = ApplicationLicenseInformation.NewTrialExpired(Application.Configuration, HostedCompany, "", "")
            ErrorLog.MsgLog(Application.Configuration, "No registration found and registration is required.", Nothing, "")
            HostedCompany.LicenseSummary = LicenseInfo.ToXML()
            HostedCompany.Counter = New Random().Next()
            HostedCompany.Save(Application.Configuration)
        End If

    End Sub

    Public Sub Recheck()
        Recheck(False)
    End Sub

    ''' <summary>
    ''' Runtime rechecks always use normal allocation, so they can register with stored support
    ''' credentials but never force a trial-expired license.
    ''' </summary>
    Public Sub Recheck(ForceCheck As Boolean)
        CheckLicense(ForceCheck, ENAllocApplicationLicense.ALLOCATION)
    End Sub

    Public Function IsAuthorized(ByVal OptionNum As LicenseOption) As Boolean
        Return LicenseInfo.IsAuthorized(OptionNum)
    End Function

    Public Function IsDiscontinued(ByVal OptionNum As LicenseOption) As Boolean
        Return LicenseInfo.IsDiscontinued(OptionNum)
    End Function

    ''' <summary>
    ''' Option numbers are 1-based; anything outside 1 to the array length returns an empty string
    ''' instead of throwing.
    ''' </summary>
    Public Shared Function GetLicenseOptionName(ByVal OptionNum As LicenseOption) As String
        If OptionNum >= 1 And OptionNum <= LicenseOptionDescription.Length Then
            Return LicenseOptionDescription(OptionNum - 1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Installs an offline registration response. The text is decoded with DecryptPassword, parsed
    ''' and validated without a request ID, but with this machine's ID. A non-trial current license
    ''' requires the response to be no older than its timestamp. On success the decoded XML becomes
    ''' the stored summary, and a running instance sees it on its next CheckLicense.
    ''' </summary>
    Public Shared Sub ApplyRegistration(Config As ApplicationConfiguration, Response As String)
        Dim HostedCompany As New HostedCompanyInformation(Config)
        Dim oldLicenseInfo As New ApplicationLicenseInformation(Config, HostedCompany)
        Dim RequestID As String = ""

        Dim UnencryptedXml As String
        Dim XmlDoc As XPathDocument
        Dim Navigator As XPathNavigator

        Try
            UnencryptedXml = DecryptPassword(Response, "LICENSE_ENCRYPTION_KEY_PLACEHOLDER")
        Catch ex As FormatException
            Throw New ACCTivateCouldNotRegisterException("Not a valid registration response.")
        End Try
        Try
            XmlDoc = XmlRpc.NewXPathDocument(UnencryptedXml, False, True, Nothing)
        Catch ex As Exception
            Throw New ACCTivateCouldNotRegisterException("Not a valid registration response.")
        End Try
        Navigator = XmlDoc.CreateNavigator

        ' For a trial, DateTime.MinValue lets any timestamp through, so only paid licenses are
        ' protected against being replaced by an older response.
        If ValidateResponse(Config, UnencryptedXml, Navigator, RequestID, HostedCompany.MachineID, False, If(oldLicenseInfo.Trial, DateTime.MinValue, oldLicenseInfo.Timestamp)) Then
            HostedCompany.IncrementCounter()
            HostedCompany.LicenseSummary = UnencryptedXml
            HostedCompany.Save(Config)
        Else
            Throw New ACCTivateCouldNotRegisterException("Registration server returned invalid response.")
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole file as text and applies it; ApplyRegistration runs while the reader is
    ''' still open, and its exceptions pass straight through.
    ''' </summary>
    Public Shared Sub ApplyRegistrationFile(Config As ApplicationConfiguration, Filepath As String)
        Dim response As String

        Using reader = New StreamReader(Filepath)
            response = reader.ReadToEnd

            ApplyRegistration(Config, response)
        End Using
    End Sub

    ''' <summary>
    ''' Builds the offline registration request. The same Register URL the online path calls is
    ''' wrapped in a RequestURL element. That element is XML-encrypted to the server's public key
    ''' and the whole document is then encoded with EncryptPassword. RequestID is empty, which
    ''' matches ApplyRegistration passing an empty expected ID.
    ''' </summary>
    Public Shared Function GetRegistrationRequest(Config As ApplicationConfiguration, LoginID As String, Password As String) As String
        Dim XmlDoc As XmlDocument
        Dim HostedCompany As ApplicationLicense.HostedCompanyInformation
        Dim RequestID As String
        Dim Url As String

        XmlDoc = New XmlDocument()
        HostedCompany = New ApplicationLicense.HostedCompanyInformation(Config)
        RequestID = ""

        Url = RegistrationUrl & String.Format("?Request=Register&LoginID={0}&Password={1}&MachineID={2}&MachineName={3}&Counter={4}&RequestID={5}&Version={6}", EscapeURL(LoginID), EscapeURL(Password), EscapeURL(HostedCompany.MachineID), EscapeURL(HostedCompany.MachineName), EscapeURL(HostedCompany.Counter), EscapeURL(RequestID), EscapeURL(GetACCTivateVersion().ToString))

        Dim e As XmlElement
        e = XmlDoc.CreateElement("RequestURL")
        e.AppendChild(XmlDoc.CreateTextNode(Url))
        XmlDoc.AppendChild(e)

        Dim jsonString As String

        Using rsa As Security.Cryptography.RSACryptoServiceProvider = New RSACryptoServiceProvider
            rsa.ImportParameters(RSAParameters)
            EncryptXMLElement(RSAParameters, e)

            jsonString = EncryptPassword(XmlDoc.OuterXml, "LICENSE_ENCRYPTION_KEY_PLACEHOLDER")

        End Using

        Return jsonString
    End Function

    ''' <summary>
    ''' False overwrites any existing file at Filepath.
    ''' </summary>
    Public Shared Sub WriteRegistrationFile(Config As ApplicationConfiguration, Filepath As String, LoginID As String, Password As String)
        Using writer = New StreamWriter(Filepath, False)
            writer.Write(GetRegistrationRequest(Config, LoginID, Password))
        End Using
    End Sub

    ''' <summary>
    ''' Registers online with a login and password. Every non-Success status throws, with the
    ''' server's Message added when present. A Success that yields an expired trial or an invalid
    ''' license also throws. The Finally block advances and saves the counter and whatever summary
    ''' was set on every path, including failures.
    ''' </summary>
    Public Sub Register(LoginID As String, Password As String, Warn As Boolean)
        Dim rpc As XmlRpc
        Dim rawResults As String
        Dim Errormsg As String
        Dim XmlDoc As XPathDocument
        Dim Navigator As XPathNavigator

        rpc = New XmlRpc
        Dim HostedCompany As New ApplicationLicense.HostedCompanyInformation(Application.Configuration)

        Try
            Dim RequestID As String

            RequestID = GetGUID()
            Try
                ' Warn=True is added only when requested; CheckLicense sets it for every
                ' allocation mode except trial-only.
                rawResults = rpc.GetRequestReturnString(RegistrationUrl & String.Format("?Request=Register&LoginID={0}&Password={1}&MachineID={2}&MachineName={3}&Counter={4}&RequestID={5}&Version={6}" & If(Warn, "&Warn=True", ""), EscapeURL(LoginID), EscapeURL(Password), EscapeURL(HostedCompany.MachineID), EscapeURL(HostedCompany.MachineName), EscapeURL(HostedCompany.Counter), EscapeURL(RequestID), EscapeURL(GetACCTivateVersion().ToString)), "", "", False, Nothing, "", "", False, 0)
                XmlDoc = XmlRpc.NewXPathDocument(rawResults, False, True, Nothing)
                Navigator = XmlDoc.CreateNavigator
            Catch ex As Exception
                Errormsg = "Acctivate registration webservice call failed: " & ex.Message
                ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                Throw
            End Try

            If ValidateResponse(Application, rawResults, Navigator, RequestID, HostedCompany.MachineID, False, Nothing) Then
                Dim Status As String
                Dim Message As String

                Status = GetXPathValue(Navigator, "/Response/Status", Nothing)
                Message = GetXPathValue(Navigator, "/Response/Result/Message", Nothing)
                If Status = "Success" Then

                    Try
                        LicenseInfo = New ApplicationLicenseInformation(Application.Configuration, HostedCompany, rawResults, Navigator)
                    Catch ex As ACCTivateException
                        Errormsg = "Registration server returned invalid response: " & ex.Message
                        ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                        Throw New ACCTivateCouldNotRegisterException(Errormsg)
                    End Try

                    ' Checked before the summary is assigned, so a rejected expired trial never
                    ' replaces the stored license.
                    If LicenseInfo.Expired AndAlso LicenseInfo.Trial Then
                        Errormsg = "Unable to register license.  License returned by server is invalid or has expired."
                        ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                        Throw New ACCTivateCouldNotRegisterException(Errormsg)
                    End If

                    Application.Configuration.DeleteUpdateSubscriptionSection()

                    ' Assigned before the version check below, so an expired license with a
                    ' version limit is still saved by the Finally block even though this method
                    ' then throws.
                    HostedCompany.LicenseSummary = rawResults

                    If LicenseInfo.Expired AndAlso LicenseInfo.LatestAllowedVersion <> "any" Then
                        Errormsg = "Unable to register license.  " & LicenseInfo.LongTrialMessage
                        ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                        Throw New ACCTivateCouldNotRegisterException(Errormsg)
                    End If

                    Errormsg = "Registration successful.  " & If(Message <> "", Message & "  ", "") & "Registered to: " + LicenseInfo.LicensedTo + ", Acctivate ID: " + LicenseInfo.LoginID
                    ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")

                Else
                    If Status = "Not registered" Then

                        Errormsg = "Unable to register license.  " & If(Message <> "", Message & "  ", "") & Application.Configuration.RegistrationInstructions
                        ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                        Throw New ACCTivateCouldNotRegisterException(Errormsg)

                    ElseIf Status = "License not found" Then
                        Errormsg = "Unable to register license.  " & If(Message <> "", Message, "The login name or password is invalid or the account is not qualified for a licensed version of Acctivate.") & "  " & Application.Configuration.RegistrationInstructions
                        ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                        Throw New ACCTivateCouldNotRegisterException(Errormsg)

                    ElseIf Status = "Registered elsewhere" Then
                        If Message = "" Then
                            Message = "The site license count has been reached."
                        End If
                        Errormsg = "Unable to register license.  " & If(Message <> "", Message & "  ", "") & Application.Configuration.RegistrationInstructions
                        ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                        Throw New ACCTivateCouldNotRegisterException(Errormsg)

                    ElseIf Status = "Warning" Then
                        Errormsg = Message & If(Message <> "", "  ", "") & Application.Configuration.RegistrationInstructions
                        ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                        ' A Warning status is raised as a general license exception with its own
                        ' code, not as a registration failure, so callers can tell the two apart.
                        Throw New ACCTivateLicenseException(Errormsg, &HA0000009)
                    Else
                        Errormsg = "Unable to register license.  " & Status & "." & If(Message <> "", "  " & Message, "")
                        ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                        Throw New ACCTivateCouldNotRegisterException(Errormsg)
                    End If
                End If
            Else
                Errormsg = "Registration server returned invalid response."
                ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                Throw New ACCTivateCouldNotRegisterException(Errormsg)
            End If
        Finally
            ' HostedCompany is built before the Try, so this always has a row to save, even when
            ' the web call itself failed.
            HostedCompany.IncrementCounter()
            HostedCompany.Save(Application.Configuration)
        End Try

    End Sub

    Public ReadOnly Property Registered() As Boolean
        Get
            ' True whenever the current license carries a registration GUID, whether or not it has
            ' expired.
            Return License.GUIDRegistration IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Asks the server to release this registration and, on Success or Not registered, replaces the
    ''' stored license with a trial-expired one. Any other status, an invalid response or a failed
    ''' call throws. Unlike Register, the counter is only advanced on the success path.
    ''' </summary>
    Public Sub Unregister(LoginID As String, Password As String)
        Dim rpc As XmlRpc
        Dim rawResults As String
        Dim Errormsg As String

        rpc = New XmlRpc

        If License.GUIDRegistration Is Nothing Then
            Throw New ACCTivateCouldNotUnregisterException("Acctivate unregistration failed.  Acctivate does not appear to be registered.")
        End If

        Dim XmlDoc As XPathDocument
        Dim Navigator As XPathNavigator
        Dim HostedCompany As ApplicationLicense.HostedCompanyInformation
        Dim RequestID As String

        Try
            HostedCompany = New ApplicationLicense.HostedCompanyInformation(Application.Configuration)

            RequestID = GetGUID()
            rawResults = rpc.GetRequestReturnString(RegistrationUrl & String.Format("?Request=Unregister&GUIDRegistration={0}&LoginID={1}&Password={2}&MachineID={3}&MachineName={4}&Counter={5}&RequestID={6}&Version={7}", EscapeURL(License.GUIDRegistration.Value.ToString("B")), EscapeURL(LoginID), EscapeURL(Password), EscapeURL(HostedCompany.MachineID), EscapeURL(HostedCompany.MachineName), EscapeURL(HostedCompany.Counter), EscapeURL(RequestID), EscapeURL(GetACCTivateVersion().ToString)), "", "", False, Nothing, "", "", False, 0)

            XmlDoc = XmlRpc.NewXPathDocument(rawResults, False, True, Nothing)
            Navigator = XmlDoc.CreateNavigator
        Catch ex As Exception
            Errormsg = "Acctivate unregistration webservice call failed: " & ex.Message
            ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
            Throw
        End Try

        ' An empty expected machine ID skips the MachineID comparison for this request.
        If ValidateResponse(Application, rawResults, Navigator, RequestID, "", False, Nothing) Then
            Dim Status As String

            Status = GetXPathValue(Navigator, "/Response/Status", Nothing)
            ' Not registered counts as success because the server already has no registration for
            ' this machine.
            If Status = "Success" Or Status = "Not registered" Then
                LicenseInfo = ApplicationLicenseInformation.NewTrialExpired(Application.Configuration, HostedCompany, "", "")
                HostedCompany.LicenseSummary = LicenseInfo.ToXML()
                HostedCompany.IncrementCounter()
                HostedCompany.Save(Application.Configuration)

                Errormsg = "Acctivate unregistration succeeded."
                ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
            Else
                If Status = "License not found" Then
                    Errormsg = "Acctivate unregistration failed.  Invalid login or incorrect password."
                    ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                    Throw New ACCTivateCouldNotUnregisterException(Errormsg)
                End If

                Errormsg = "Acctivate unregistration failed: " + Status + "."
                ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
                Throw New ACCTivateCouldNotUnregisterException(Errormsg)
            End If
        Else
            Errormsg = "Acctivate unregistration failed.  Registration server returned invalid response."
            ErrorLog.MsgLog(Application.Configuration, Errormsg, Nothing, "")
            Throw New ACCTivateCouldNotUnregisterException(Errormsg)
        End If

    End Sub

    Public ReadOnly Property DesktopUserCount() As Integer
        Get
            Return LicenseInfo.DesktopUserCount
        End Get
    End Property

    Public ReadOnly Property EDIPartnerCount() As Integer
        Get
            Return LicenseInfo.EDIPartnerCount
        End Get
    End Property

    Public ReadOnly Property MobileDeviceCount() As Integer
        Get
            Return LicenseInfo.MobileDeviceCount
        End Get
    End Property

    Public ReadOnly Property WebStoreCount() As Integer
        Get
            Return LicenseInfo.WebStoreCount
        End Get
    End Property

    Public ReadOnly Property ErrCode() As Integer
        Get
            Return m_ErrorNumber
        End Get
    End Property
    Public ReadOnly Property ErrString() As String
        Get
            Return m_ErrorMessage
        End Get
    End Property
    Public ReadOnly Property Licensed() As Boolean
        Get
            Licensed = LicenseInfo.Licensed
        End Get
    End Property
    Public ReadOnly Property LicOptions() As String
        Get
            Return LicenseInfo.LicOptions
        End Get
    End Property
    Public ReadOnly Property LicOptionsText() As String
        Get
            Return Join(LicOptionArray, "; ")
        End Get
    End Property
    ''' <summary>
    ''' Lists the names of authorized, non-discontinued options sorted alphabetically. The counts
    ''' are appended after the sort, so they always come last in this order: EDI partners, mobile
    ''' devices, users, web stores. Only the user count is listed even when zero.
    ''' </summary>
    Public ReadOnly Property LicOptionArray() As String()
        Get
            Dim Result As New List(Of String)

            For Each option_num As LicenseOption In [Enum].GetValues(GetType(LicenseOption))
                If Not IsDiscontinued(option_num) AndAlso IsAuthorized(option_num) Then
                    Result.Add(GetLicenseOptionName(option_num))
                End If
            Next
            Result.Sort()

            If LicenseInfo.EDIPartnerCount > 0 Then Result.Add("Licensed EDI Partners: " & LicenseInfo.EDIPartnerCount)
            If LicenseInfo.MobileDeviceCount > 0 Then Result.Add("Licensed Mobile Devices: " & LicenseInfo.MobileDeviceCount)
            Result.Add("Licensed Users: " & LicenseInfo.DesktopUserCount)
            If LicenseInfo.WebStoreCount > 0 Then Result.Add("Licensed Web Stores: " & LicenseInfo.WebStoreCount)

            Return Result.ToArray
        End Get
    End Property

    Public Function GetOSVersion() As String
        GetOSVersion = Environment.OSVersion.ToString
    End Function

    Public ReadOnly Property Trial() As Boolean
        Get
            Trial = LicenseInfo.Trial
        End Get
    End Property

    Public ReadOnly Property InGracePeriod() As Boolean
        Get
            Return LicenseInfo.InGracePeriod
        End Get
    End Property
    Public ReadOnly Property TrialCount() As Integer
        Get
            TrialCount = LicenseInfo.TrialCount
        End Get
    End Property

    Public ReadOnly Property Expired() As Boolean
        Get
            Expired = LicenseInfo.Expired
        End Get
    End Property

    Public ReadOnly Property Restriction() As ApplicationLicenseInformation.TrialRestriction
        Get
            Return LicenseInfo.Restriction
        End Get
    End Property
    Public ReadOnly Property License() As ApplicationLicenseInformation
        Get
            Return LicenseInfo
        End Get
    End Property

    ''' <summary>
    ''' Loads and saves the single tbHostedCompany row in the master database that holds the
    ''' encrypted license summary and the request counter. It also derives the machine identity sent
    ''' to the registration server.
    ''' </summary>
    Public Class HostedCompanyInformation
        Public GUIDMachine As Guid
        Public GUIDHostedCompany As Guid
        Public MachineName As String
        Public MachineID As String
        ''' <summary>
        ''' Decrypted license XML; an empty string means no license is stored.
        ''' </summary>
        Public LicenseSummary As String
        ''' <summary>
        ''' Sent with every server request and advanced after every attempt; persisted encrypted in
        ''' the Generation column.
        ''' </summary>
        Public Counter As Integer

        Public Sub New(Configuration As ApplicationConfiguration)
            Dim ACCTivatePath As String
            Dim HashSource As List(Of Byte)
            Dim Hash As Byte()
            Dim ShortHash(7) As Byte
            Dim Hasher As SHA1CryptoServiceProvider
            Dim DataPath As String

            Using Connection As SqlConnection = Configuration.OpenMasterDBConnectionADODotNet()
                Using Command As New SqlCommand()
                    Command.Connection = Connection
                    ' Creates the row when the table is empty. The SELECT 1 runs only inside that
                    ' branch, so the reader has a row only when an insert happened, which is what
                    ' gets logged.
                    Command.CommandText = "IF NOT EXISTS(SELECT * FROM tbHostedCompany) BEGIN INSERT INTO tbHostedCompany (GUIDHostedCompany,CompanyName,Generation) VALUES(NEWID(),'','') SELECT 1 END"
                    Using Reader As SqlDataReader = Command.ExecuteReader()
                        If Reader.Read() Then ErrorLog.MsgLog(Configuration, "Created new license record", Nothing, "")
                    End Using
                End Using

                Using Command As New SqlCommand()
                    Command.Connection = Connection
                    ' The WHERE clause returns nothing when the table holds more than one row,
                    ' which leads to the "machine ID" exception below. The machine GUID comes from
                    ' the configuration when set and from fnGetMachineGUID otherwise.
                    Command.CommandText = "SELECT " & If(Configuration.HostedMachineGUID.HasValue, "", "dbo.fnGetMachineGUID() AS GUIDMachine, ") & "GUIDHostedCompany, LicenseSummary, Generation, @@SERVERNAME AS ServerName FROM tbHostedCompany WHERE (SELECT COUNT(*) FROM tbHostedCompany) = 1"
                    Using Reader As SqlDataReader = Command.ExecuteReader()
                        If Reader.Read() Then
                            Dim Position As Integer

                            If Configuration.HostedMachineGUID.HasValue Then
                                GUIDMachine = Configuration.HostedMachineGUID.Value
                            Else
                                GUIDMachine = CType(Reader("GUIDMachine"), Guid)
                            End If
                            GUIDHostedCompany = CType(Reader("GUIDHostedCompany"), Guid)
                            LicenseSummary = DecryptLicenseSummary(DefaultIfNull(Reader("LicenseSummary"), ""))
                            ' A Generation value that fails to decrypt or check discards the
                            ' stored summary as well and starts a random counter. CheckLicense
                            ' then sees no license and stores a trial-expired one.
                            Try
                                Counter = DecryptCounter(DefaultIfNull(Reader("Generation"), ""))
                            Catch ex As Exception
                                LicenseSummary = ""
                                Counter = New Random().Next()
                            End Try

                            If IsDBNull(Reader("ServerName")) Then Throw New ACCTivateLicenseException("Unable to get SQL Server's name: @@SERVERNAME is NULL", &HA0000003)
                            MachineName = CStr(Reader("ServerName"))
                            ' Drops a named-instance suffix, so "SQLHOST\INSTANCE" becomes
                            ' "SQLHOST".
                            Position = MachineName.IndexOf("\"c)
                            If Position >= 0 Then MachineName = MachineName.Substring(0, Position)
                        Else
                            Throw New ACCTivateApplicationLicenseException("Unable to get SQL Server's machine ID", &HA0000003)
                        End If
                    End Using
                End Using
            End Using

            ACCTivatePath = Configuration.GetACCTivatePath()
            HashSource = New List(Of Byte)
            ' MachineID is the first 8 bytes of a SHA-1 hash over the machine GUID, the hosted
            ' company GUID and the lowercased data path. As Base64 that is always a 12-character
            ' string ending in one "=". Lowercasing keeps the ID stable when the data path differs
            ' only in case. Changing any of the three inputs changes the ID the server expects.
            HashSource.AddRange(GUIDMachine.ToByteArray())
            HashSource.AddRange(GUIDHostedCompany.ToByteArray())
            DataPath = Configuration.RawACCTivateDataPath.ToLowerInvariant()
            HashSource.AddRange(System.Text.Encoding.UTF8.GetBytes(DataPath))
            Hasher = New SHA1CryptoServiceProvider()
            Hash = Hasher.ComputeHash(HashSource.ToArray())
            Array.ConstrainedCopy(Hash, 0, ShortHash, 0, ShortHash.Length)
            MachineID = Convert.ToBase64String(ShortHash)
        End Sub

        ''' <summary>
        ''' Writes the summary and counter back encrypted. HostedCompanyFilter is never set; when
        ''' the GUID parameter arrives as NULL, the IS NULL branch matches every row, which the
        ''' constructor's single-row rule keeps to one.
        ''' </summary>
        Public Sub Save(Configuration As ApplicationConfiguration)
            Dim HostedCompanyFilter As Guid?
            HostedCompanyFilter = Nothing

            Using Connection As SqlConnection = Configuration.OpenMasterDBConnectionADODotNet()
                Dim Command As New SqlCommand("UPDATE tbHostedCompany SET LicenseSummary = @LicenseSummary, Generation = @Generation WHERE GUIDHostedCompany = @GUIDHostedCompany OR @GUIDHostedCompany IS NULL", Connection)
                Command.Parameters.Add("@LicenseSummary", SqlDbType.Text).Value = EncryptPassword(LicenseSummary, "LICENSE_ENCRYPTION_KEY_PLACEHOLDER")
                Command.Parameters.Add("@Generation", SqlDbType.VarChar).Value = EncryptCounter(Counter)
                Command.Parameters.Add("@GUIDHostedCompany", SqlDbType.UniqueIdentifier).Value = Common.IfNull(HostedCompanyFilter, DBNull.Value, Nothing)
                Command.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Wraps from Integer.MaxValue to 0, because Visual Basic's checked arithmetic would
        ''' otherwise throw OverflowException.
        ''' </summary>
        Public Sub IncrementCounter()
            If Counter = Integer.MaxValue Then
                Counter = 0
            Else
                Counter += 1
            End If
        End Sub

        Private Function DecryptLicenseSummary(EncryptedValue As String) As String
            If EncryptedValue = "" Then
                Return ""
            Else
                Return System.Text.Encoding.UTF8.GetString(MD5Crypt.DecryptAsBinary(System.Text.Encoding.ASCII.GetBytes("LICENSE_ENCRYPTION_KEY_PLACEHOLDER"), EncryptedValue))
            End If
        End Function

        Private Function EncryptLicenseSummary(Value As String) As String
            If Value = "" Then
                Return ""
            Else
                Return MD5Crypt.Encrypt(System.Text.Encoding.ASCII.GetBytes("LICENSE_ENCRYPTION_KEY_PLACEHOLDER"), System.Text.Encoding.UTF8.GetBytes(Value))
            End If
        End Function

        ''' <summary>
        ''' An empty column reads as 0. Otherwise the decrypted bytes must be exactly 8 and hold the
        ''' same Int32 twice, as EncryptCounter writes them; anything else throws, and the
        ''' constructor catches that.
        ''' </summary>
        Private Function DecryptCounter(EncryptedValue As String) As Integer
            If EncryptedValue = "" Then
                Return 0
            Else
                Dim Decrypted As Byte() = MD5Crypt.DecryptAsBinary(System.Text.Encoding.ASCII.GetBytes("LICENSE_ENCRYPTION_KEY_PLACEHOLDER"), EncryptedValue)
                If Decrypted.Length <> 8 OrElse Not (BitConverter.ToInt32(Decrypted, 0) = BitConverter.ToInt32(Decrypted, 4)) Then Throw New ACCTivateLicenseCheckFailedException("Generation column value is invalid")
                Return BitConverter.ToInt32(Decrypted, 0)
            End If
        End Function

        ''' <summary>
        ''' Stores the value twice so a tampered or corrupt value can be detected on read. A counter
        ''' of 5 becomes bytes 05 00 00 00 05 00 00 00 on a little-endian machine before encryption.
        ''' </summary>
        Private Function EncryptCounter(Counter As Integer) As String
            Dim Data As New List(Of Byte)
            Data.AddRange(BitConverter.GetBytes(Counter))
            Data.AddRange(BitConverter.GetBytes(Counter))
            Return MD5Crypt.Encrypt(System.Text.Encoding.ASCII.GetBytes("LICENSE_ENCRYPTION_KEY_PLACEHOLDER"), Data.ToArray())
        End Function
    End Class

End Class
End Namespace
