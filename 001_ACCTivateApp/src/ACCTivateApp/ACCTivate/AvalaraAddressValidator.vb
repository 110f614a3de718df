' Sends an application address to the Avalara AvaTax address service and maps the corrected result
' back into an application Address. An AddressSvc is built either from the company's stored
' Avalara options or from explicit credentials. Fields are then copied into a ValidateRequest, and
' the first returned address is converted using the session's user. Both ValidateAddress versions
' share the same result rule: a clean success returns the corrected address, an error or exception
' throws, and anything else returns the input unchanged.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports Avalara.AvaTax.Adapter
Imports Avalara.AvaTax.Adapter.AddressService

Namespace ACCTivateApp.ACCTivate
Public Class AvalaraAddressValidator

    Implements IAddressValidator

    ''' <summary>
    ''' Supplies both the company options used for credentials and the user attached to each
    ''' returned Address.
    ''' </summary>
    Private Session As Session

    Sub New(Session As Session)

        Me.Session = Session

    End Sub

    Friend Shared Function NewAddressSvc(Session As Session) As AddressSvc

        ' Reads the account number, license key and URL from company options on every call, so a
        ' change to the options takes effect on the next validation.
        Return NewAddressSvc(Session.Company.GetOptionStr("Avalara", "AccountNumber"), Session.Company.GetOptionStr("Avalara", "LicenseKey"), Session.Company.GetOptionStr("Avalara", "URL"))

    End Function

    Friend Shared Function NewAddressSvc(AccountNumber As String, LicenseKey As String, URL As String) As AddressSvc

        Dim Service As New AddressSvc()
        Service.Configuration.Security.Account = AccountNumber
        Service.Configuration.Security.License = LicenseKey
        Service.Configuration.Url = URL
        ' ViaUrl is given the same endpoint as Url, so requests go straight to the configured
        ' service.
        Service.Configuration.ViaUrl = Service.Configuration.Url
        Service.Profile.Client = ACCTivate.Tax.AvalaraTaxCalculator.Client

        Return Service

    End Function

    Friend Shared Sub SetAddress(Destination As AddressService.Address, Source As IReadonlyAddress)

        With Destination
            .Line1 = Source.Address1
            .Line2 = Source.Address2
            .Line3 = Source.Address3
            .City = Source.City
            ' The service's Region and PostalCode hold the application's State and Zip; GetAddress
            ' applies the reverse mapping.
            .Region = Source.State
            .Country = Source.Country
            .PostalCode = Source.Zip
        End With

    End Sub

    Friend Shared Function GetAddress(User As User, Source As ValidAddress) As Address

        Dim Result As New Address(User)
        With Result
            .Address1 = Source.Line1
            .Address2 = Source.Line2
            .Address3 = Source.Line3
            .City = Source.City
            .State = Source.Region
            .Country = Source.Country
            .Zip = Source.PostalCode
        End With

        Return Result

    End Function

    Public Function ValidateAddress(Address As IAddressBase) As IAddressBase Implements IAddressValidator.ValidateAddress

        Dim Service As AddressSvc = NewAddressSvc(Session)

        Dim Request As New ValidateRequest()
        Request.Address = New AddressService.Address()
        SetAddress(Request.Address, Address)

        Dim Result As ValidateResult = Service.Validate(Request)

        ' Success is accepted only when no messages were returned and at least one address came
        ' back; only the first candidate is used.
        If Result.ResultCode = SeverityLevel.Success AndAlso Result.Messages.Count = 0 AndAlso Result.Addresses.Count > 0 Then

            Return GetAddress(Session.User, Result.Addresses(0))

        ElseIf Result.ResultCode = SeverityLevel.Exception Or Result.ResultCode = SeverityLevel.Error Then

            Throw New ACCTivateException(ACCTivate.Tax.AvalaraTaxCalculator.MessagesToString(Result.Messages))

        Else

            ' Covers warnings, and success that came with messages or no addresses: the caller
            ' gets its own address back unaltered instead of an error.
            Return Address

        End If

    End Function

    ''' <summary>
    ''' Does the same as the instance method, but takes credentials from the arguments rather than
    ''' from company options. The session is used only for the user on the returned Address.
    ''' </summary>
    Public Shared Function ValidateAddress(Session As Session, AccountNumber As String, LicenseKey As String, URL As String, Address As IAddressBase) As IAddressBase

        Dim Service As AddressSvc = NewAddressSvc(AccountNumber, LicenseKey, URL)

        Dim Request As New ValidateRequest()
        Request.Address = New AddressService.Address()
        SetAddress(Request.Address, Address)

        Dim Result As ValidateResult = Service.Validate(Request)

        If Result.ResultCode = SeverityLevel.Success AndAlso Result.Messages.Count = 0 AndAlso Result.Addresses.Count > 0 Then

            Return GetAddress(Session.User, Result.Addresses(0))

        ElseIf Result.ResultCode = SeverityLevel.Exception Or Result.ResultCode = SeverityLevel.Error Then

            Throw New ACCTivateException(ACCTivate.Tax.AvalaraTaxCalculator.MessagesToString(Result.Messages))

        Else

            Return Address

        End If

    End Function

End Class
End Namespace
