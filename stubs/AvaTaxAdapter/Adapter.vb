' Stand-in for the AvaTax adapter, the client of a tax and address web service that cannot be had
' here. It answers from the request alone: addresses are checked for the parts a lookup needs and
' given back in standard form; tax documents are kept for the session, so committing a document
' twice or cancelling an unknown one fails as the service does. Tax rates belong to the service,
' so every line comes back with no tax.
Imports System.Text.RegularExpressions

Namespace Avalara.AvaTax.Adapter

    Public Enum SeverityLevel
        Success
        Warning
        [Error]
        Exception
    End Enum

    Public Class Message
        Public Property Name As String = ""
        Public Property Summary As String = ""
        Public Property Severity As SeverityLevel
    End Class

    Public Class Messages
        Inherits List(Of Message)
    End Class

    Public Class Security
        Public Property Account As String = ""
        Public Property License As String = ""
    End Class

    Public Class Configuration
        Public Property Url As String = ""
        Public Property ViaUrl As String = ""
        Public ReadOnly Property Security As New Security
    End Class

    Public Class Profile
        Public Property Client As String = ""
    End Class

    Public Class BaseResult
        Public Property ResultCode As SeverityLevel = SeverityLevel.Success
        Public ReadOnly Property Messages As New Messages

        Friend Sub AddError(ByVal Name As String, ByVal Summary As String)
            Messages.Add(New Message With {.Name = Name, .Summary = Summary, .Severity = SeverityLevel.Error})
            ResultCode = SeverityLevel.Error
        End Sub
    End Class

    Public MustInherit Class BaseSvc
        Public ReadOnly Property Configuration As New Configuration
        Public ReadOnly Property Profile As New Profile

        ''' <summary>Fails as the service does when no account or licence key is given.</summary>
        Friend Function Authenticated(ByVal Result As BaseResult) As Boolean
            ' Any non-empty account and licence pass this check in this stub, unlike the service,
            ' which also rejects a pair it does not recognise; Configuration.Url and ViaUrl are
            ' never read.
            If Configuration.Security.Account = "" OrElse Configuration.Security.License = "" Then
                Result.AddError("AuthenticationException", "The user or account could not be authenticated.")
                Return False
            End If
            Return True
        End Function
    End Class

End Namespace

Namespace Avalara.AvaTax.Adapter.AddressService

    Public Class Address
        Public Property Line1 As String = ""
        Public Property Line2 As String = ""
        Public Property Line3 As String = ""
        Public Property City As String = ""
        Public Property Region As String = ""
        Public Property Country As String = ""
        Public Property PostalCode As String = ""
    End Class

    Public Class ValidAddress
        Inherits Address
    End Class

    Public Class ValidateRequest
        Public Property Address As Address
    End Class

    Public Class ValidateResult
        Inherits BaseResult
        Public ReadOnly Property Addresses As New List(Of ValidAddress)
    End Class

    Public Class AddressSvc
        Inherits BaseSvc

        ''' <summary>
        ''' An address needs a street line and either a postal code or a city and region. It comes
        ''' back in capitals, trimmed, with a US postal code as 12345 or 12345-6789.
        ''' </summary>
        Public Function Validate(ByVal Request As ValidateRequest) As ValidateResult
            Dim Result As New ValidateResult
            If Not Authenticated(Result) Then Return Result
            Dim A As Address = Request.Address
            Dim Norm = Function(S As String) Regex.Replace(If(S, "").Trim, "\s+", " ").ToUpperInvariant
            Dim V As New ValidAddress With {.Line1 = Norm(A.Line1), .Line2 = Norm(A.Line2), .Line3 = Norm(A.Line3), .City = Norm(A.City), .Region = Norm(A.Region), .Country = Norm(A.Country), .PostalCode = Norm(A.PostalCode)}
            If V.Country = "" OrElse V.Country = "USA" Then V.Country = "US"
            If V.Line1 = "" Then
                Result.AddError("AddressRangeError", "The address line is missing.")
                Return Result
            End If
            If V.PostalCode = "" AndAlso (V.City = "" OrElse V.Region = "") Then
                Result.AddError("AddressUnknownError", "The address needs a postal code or a city and region.")
                Return Result
            End If
            If V.Country = "US" AndAlso V.PostalCode <> "" Then
                Dim Digits As String = Regex.Replace(V.PostalCode, "[^0-9]", "")
                If Digits.Length <> 5 AndAlso Digits.Length <> 9 Then
                    Result.AddError("PostalCodeError", "The postal code '" & V.PostalCode & "' is not valid.")
                    Return Result
                End If
                V.PostalCode = If(Digits.Length = 9, Digits.Substring(0, 5) & "-" & Digits.Substring(5), Digits)
            End If
            Result.Addresses.Add(V)
            Return Result
        End Function
    End Class

End Namespace

Namespace Avalara.AvaTax.Adapter.TaxService

    Public Enum DocumentType
        SalesOrder
        SalesInvoice
        ReturnOrder
        ReturnInvoice
    End Enum

    Public Enum DetailLevel
        Summary
        Document
        Line
        Tax
    End Enum

    Public Enum TaxOverrideType
        None
        TaxAmount
        Exemption
        TaxDate
    End Enum

    Public Enum CancelCode
        Unspecified
        PostFailed
        DocDeleted
        DocVoided
    End Enum

    Public Class TaxOverride
        Public Property TaxOverrideType As TaxOverrideType
        Public Property TaxDate As Date
        Public Property Reason As String = ""
    End Class

    Public Class Line
        Public Property No As String = ""
        Public Property ItemCode As String = ""
        Public Property Qty As Decimal
        Public Property Amount As Decimal
        Public Property Description As String = ""
        Public Property TaxCode As String = ""
        Public Property TaxIncluded As Boolean
        Public Property OriginAddress As AddressService.Address
        Public Property DestinationAddress As AddressService.Address
    End Class

    Public Class TaxLine
        Public Property No As String = ""
        Public Property Taxable As Decimal
        Public Property Tax As Decimal
    End Class

    Public Class GetTaxRequest
        Public Property CompanyCode As String = ""
        Public Property DocCode As String = ""
        Public Property DocDate As Date
        Public Property DocType As DocumentType
        Public Property DetailLevel As DetailLevel
        Public Property PurchaseOrderNo As String = ""
        Public Property CustomerCode As String = ""
        Public Property CurrencyCode As String = ""
        Public Property ExchangeRate As Decimal
        Public Property ExemptionNo As String = ""
        Public Property CustomerUsageType As String = ""
        Public Property LocationCode As String = ""
        Public Property Commit As Boolean
        Public ReadOnly Property TaxOverride As New TaxOverride
        Public ReadOnly Property Lines As New List(Of Line)
    End Class

    Public Class GetTaxResult
        Inherits BaseResult
        Public ReadOnly Property TaxLines As New List(Of TaxLine)
    End Class

    Public Class CancelTaxRequest
        Public Property CompanyCode As String = ""
        Public Property DocType As DocumentType
        Public Property DocCode As String = ""
        Public Property CancelCode As CancelCode
    End Class

    Public Class CancelTaxResult
        Inherits BaseResult
    End Class

    Public Class TaxSvc
        Inherits BaseSvc

        ''' <summary>Committed documents, by company, type and code, for this session.</summary>
        Private Shared ReadOnly Committed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Private Shared Function Key(ByVal CompanyCode As String, ByVal DocType As DocumentType, ByVal DocCode As String) As String
            Return CompanyCode & "|" & DocType.ToString & "|" & DocCode
        End Function

        Public Function GetTax(ByVal Request As GetTaxRequest) As GetTaxResult
            Dim Result As New GetTaxResult
            If Not Authenticated(Result) Then Return Result
            Dim DocKey As String = Key(Request.CompanyCode, Request.DocType, Request.DocCode)
            SyncLock Committed
                If Request.Commit AndAlso Committed.Contains(DocKey) Then
                    Result.AddError("DocStatusError", "Expected Saved|Posted, but the document " & Request.DocCode & " is Committed.")
                    Return Result
                End If
                For Each L As Line In Request.Lines
                    If L.DestinationAddress Is Nothing Then
                        Result.AddError("AddressError", "Line " & L.No & " has no destination address.")
                        Return Result
                    End If
                    Result.TaxLines.Add(New TaxLine With {.No = L.No, .Taxable = If(Request.ExemptionNo = "", L.Amount, 0D), .Tax = 0D})
                Next
                If Request.Commit Then Committed.Add(DocKey)
            End SyncLock
            Return Result
        End Function

        Public Function CancelTax(ByVal Request As CancelTaxRequest) As CancelTaxResult
            Dim Result As New CancelTaxResult
            If Not Authenticated(Result) Then Return Result
            ' The request's CancelCode is not read in this stub: every code removes the document
            ' from the committed set, whereas the service voids or deletes the document according
            ' to it.
            SyncLock Committed
                If Not Committed.Remove(Key(Request.CompanyCode, Request.DocType, Request.DocCode)) Then
                    Result.AddError("DocumentNotFoundError", "The document " & Request.DocCode & " was not found.")
                End If
            End SyncLock
            Return Result
        End Function
    End Class

End Namespace
