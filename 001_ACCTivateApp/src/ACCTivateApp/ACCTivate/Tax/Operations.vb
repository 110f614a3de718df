' Chooses and opens the tax calculator for a tax category, and handles invoice voids and documents
' with nothing to tax. TaxCalculatorMethod decides whether the AvaTax route is usable, and
' OpenTaxCalculator turns that decision into a calculator object. SubmitVoidedInvoice looks up an
' invoice's category by its number before handing the void to a calculator that supports it.
Imports System.Data.SqlClient
Namespace ACCTivateApp.ACCTivate.Tax
Public Class Operations
    Public Shared Function TaxCalculatorMethod(Session As Session, TaxCategory As String) As String
        Dim Result As String = ""

        ' Only the category AvaTax, compared without regard to case, selects avalara; any other
        ' category leaves the result empty.
        If String.Compare(TaxCategory, "AvaTax", True) = 0 Then Result = "avalara"

        Select Case LCase(Result)
            Case "avalara"
                ' The avalara choice falls back to empty unless the AvaTax license option is
                ' authorized and the account number, license key and URL options are all
                ' non-empty.
                If Not Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.AvaTax) Then
                    Result = ""
                ElseIf Session.Company.GetOptionStr("Avalara", "AccountNumber") = "" _
                  OrElse Session.Company.GetOptionStr("Avalara", "LicenseKey") = "" _
                  OrElse Session.Company.GetOptionStr("Avalara", "URL") = "" Then
                    Result = ""
                End If
        End Select

        Return Result
    End Function

    Public Shared Function OpenTaxCalculator(Session As Session, TaxCategory As String, NoWebserviceCalls As Boolean) As ITaxCalculator
        Dim Tax As String = TaxCalculatorMethod(Session, TaxCategory)

        Select Case LCase(Tax)
            Case "avalara"
                ' Nothing comes back only for the avalara route with web service calls disabled;
                ' every other case, including an empty method, gets a DefaultTaxCalculator.
                If NoWebserviceCalls Then
                    Return Nothing
                Else
                    Return New AvalaraTaxCalculator
                End If
            Case Else
                Return New DefaultTaxCalculator
        End Select
    End Function

    Friend Shared Function GetInvoiceTaxCategory(Session As Session, InvoiceNumber As String) As String
        Dim sql As String = "SELECT c.TaxCatId FROM tbInvoice i INNER JOIN tbTaxCategory c ON c.GUIDTaxCategory = i.GUIDTaxCategory WHERE i.InvoiceNumber = @InvoiceNumber"
        Dim cmd As New SqlCommand(sql)
        cmd.Parameters.Add("@InvoiceNumber", SqlDbType.VarChar).Value = InvoiceNumber
        Return CStr2(Session.Connections.ReturnValue(cmd, Nothing))
    End Function

    Public Shared Sub SubmitVoidedInvoice(Session As Session, InvoiceNumber As String)
        Dim TaxCalculator As ITaxCalculator = OpenTaxCalculator(Session, GetInvoiceTaxCategory(Session, InvoiceNumber), False)

        If TaxCalculator Is Nothing Then Exit Sub

        ' A calculator that does not implement IVoidDocument makes the void a no-op.
        If TypeOf TaxCalculator Is IVoidDocument Then
            Dim [Type] As String = CStr(Session.Connections.ReturnValue("SELECT COALESCE([Type], '') AS [Type] FROM tbInvoice WHERE InvoiceNumber = " & DBQuote(InvoiceNumber, True), Nothing))
            ' An empty Type is treated as the invoice not being found.
            If [Type] = "" Then Throw New ACCTivateException("Invoice '" & InvoiceNumber & "' not found.")

            DirectCast(TaxCalculator, IVoidDocument).VoidDocument(Session, If([Type] = "C", DocType.CreditInvoice, DocType.Invoice), InvoiceNumber)
        End If
    End Sub

    ''' <summary>
    ''' Returns False as soon as any detail has a nonzero TaxBasis. Otherwise it zeroes every
    ''' TaxAmount, with 0D widened to a one-entry CategoryAmount, and returns True, also when there
    ''' are no details.
    ''' </summary>
    Friend Shared Function HandleNoTaxableAmounts(Doc As ITaxableDocument) As Boolean
        For Each Detail As ITaxableDetail In Doc.GetDetails
            If Detail.TaxBasis <> 0 Then Return False
        Next

        For Each Detail As ITaxableDetail In Doc.GetDetails
            Detail.TaxAmount = 0D
        Next
        Return True
    End Function

End Class
End Namespace
