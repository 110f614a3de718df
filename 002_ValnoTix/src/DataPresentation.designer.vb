Partial Public Class DataPresentation
    Inherits System.Windows.Forms.UserControl

    Public Event PrintCrystalReport As PrintCrystalReportEventHandler
    Public Event EmailCrystalReport As EmailCrystalReportEventHandler
    Public Event OpenActivity As OpenActivityEventHandler
    Public Event OpenCustomer As OpenCustomerEventHandler
    Public Event OpenInvoice As OpenInvoiceEventHandler
    Public Event OpenOrder As OpenOrderEventHandler
    Public Event OpenProduct As OpenProductEventHandler
    Public Event OpenPO As OpenPOEventHandler
    Public Event OpenTransaction As OpenTransactionEventHandler
    Public Event OpenVendor As OpenVendorEventHandler
    Public Event OpenPOInvoice As OpenPOInvoiceEventHandler
    Public Event EditCustomer As EditCustomerEventHandler
    Public Event EnterOrderForCustomer As EnterOrderForCustomerEventHandler
    Public Event EnterQuoteForCustomer As EnterQuoteForCustomerEventHandler
    Public Event EnterCreditMemoForCustomer As EnterCreditMemoForCustomerEventHandler
    Public Event CreateBAFromCustomer As CreateBAFromCustomerEventHandler
    Public Event EditOrder As EditOrderEventHandler
    Public Event CopyOrder As CopyOrderEventHandler
    Public Event CreateCreditMemoFromOrder As CreateCreditMemoFromOrderEventHandler
    Public Event DisplayShipWizard As DisplayShipWizardEventHandler
    Public Event DisplayAssemblySession As DisplayAssemblySessionEventHandler
    Public Event CreateBAFromOrder As CreateBAFromOrderEventHandler
End Class
