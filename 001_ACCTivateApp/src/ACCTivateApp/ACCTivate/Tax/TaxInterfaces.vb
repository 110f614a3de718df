Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tax

''' <summary>
''' The kind of document sent for tax; an external service keeps invoices and credits, not orders.
''' </summary>
Public Enum DocType
    Order
    Invoice
    CreditInvoice
    CreditMemo
End Enum

''' <summary>
''' How tax on an amount is rounded: Subtotal rounds each tax id's amount to the tax decimals,
''' Price rounds the per-unit total to the cost decimals, Other leaves it unrounded.
''' </summary>
Public Enum AmountTypeEnum
    Subtotal
    Price
    Other
End Enum

''' <summary>
''' Which amounts of an order a tax document reads and writes: ordered, scheduled (shipped-out)
''' or the per-unit price.
''' </summary>
Public Enum FieldEnum
    Ordered
    Scheduled
    Price
End Enum

Public Interface ITaxCalculator
    Sub CalculateTax(ByVal Session As Session, ByVal Doc As ITaxableDocument)
End Interface

Public Interface IVoidDocument
    Sub VoidDocument(Session As Session, DocType As DocType, DocNumber As String)
End Interface

Public Interface ITaxableDocument
    ReadOnly Property AmountType As AmountTypeEnum
    ReadOnly Property BranchAddress As IReadonlyAddress
    ReadOnly Property BranchID As String
    ReadOnly Property CurrencyCode As String
    ReadOnly Property CustomerID As String
    ReadOnly Property DocDate As Date
    ReadOnly Property DocNumber As String
    ReadOnly Property DocType As DocType
    ReadOnly Property ExchangeRate As Decimal
    ReadOnly Property GetDetails As List(Of ITaxableDetail)
    ReadOnly Property PONumber As String
    ReadOnly Property ShipTo As IReadonlyAddress
    ReadOnly Property SoldTo As IReadonlyAddress
    ReadOnly Property TaxDate As Date
    ReadOnly Property TaxExemptEntityUseCode As String
    ReadOnly Property TaxExemptionNumber As String
    ReadOnly Property TaxIncluded As Boolean
End Interface

Public Interface ITaxableDetail
    Property TaxAmount As CategoryAmount
    ReadOnly Property Description As String
    ReadOnly Property Freight As Boolean
    ReadOnly Property GUIDProductClass As String
    ReadOnly Property LineNumber As Integer
    ReadOnly Property ProductClassID As String
    ReadOnly Property ProductID As String
    ReadOnly Property Quantity As Decimal
    ReadOnly Property TaxBasis As Decimal
    ReadOnly Property TaxCategoryPK As String
    ReadOnly Property Taxable As Boolean
    ReadOnly Property WarehouseAddress As IReadonlyAddress
    ReadOnly Property WarehouseID As String
End Interface

End Namespace
