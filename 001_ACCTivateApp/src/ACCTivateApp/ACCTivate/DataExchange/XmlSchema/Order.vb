' Describes a sales order in the shape XmlSerializer maps, with order-level and line-level
' discount and charge lists, additional information, custom fields, lines and payments. Scalar
' values are Strings taken verbatim from element text. Charges and discounts come in five numbered
' groups, each a flat run of same-named elements collected into its own pre-created list. Each
' ApplyConversions shallow-copies its object and passes the copy to ImportState.ApplyConversions
' with a table name; the Order-level call converts only its own fields, so lines, payments and
' charges need their own calls.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange.XmlSchema
<XmlRoot(ElementName:="Order",Namespace:="http://www.acctivate.com/xmlschema/")> _
Public Class Order
  Public TemplateID As String
  Public WebOrderNumber As String
  Public WebOrderID As String
  Public OrderNumber As String
  Public OrderDate As String
  Public Type As String
  Public Deleted As String
  Public ClassID As String
  Public CustomerID As String
  Public WebCustomerID As String
  Public AlternateCustomerID As String
  Public CompanyEMail As String
  Public CustomerSelfServiceLogin As String
  Public CustomerAccountNumber As String
  Public SyncAsCustomerID As String
  Public OrderStatus As String
  Public MarketingCode As String
  Public PONumber As String
  Public Reference As String
  Public Reference2 As String
  Public BranchID As String
  Public JobNumber As String
  Public TermsCode As String
  Public ContractID As String
  Public EnteredBy As String
  Public SalespersonID As String
  Public RequestedShipDate As String
  Public ShipmentPromisedDate As String
  Public DontShipAfterDate As String
  Public DontShipBeforeDate As String
  Public SenderIDQualifier As String
  Public SenderID As String
  Public ShipToLocation As String
  Public StoreLocation As String
  Public LocationID As String
  Public ShipToDescription As String
  Public ShipToAttention As String
  Public ShipToAddress1 As String
  Public ShipToAddress2 As String
  Public ShipToAddress3 As String
  Public ShipToAddress4 As String
  Public ShipToCity As String
  Public ShipToState As String
  Public ShipToZip As String
  Public ShipToCountry As String

  Public SoldToLocationID As String
  Public SoldToName As String
  Public SoldToAddress1 As String
  Public SoldToAddress2 As String
  Public SoldToAddress3 As String
  Public SoldToAddress4 As String
  Public SoldToCity As String
  Public SoldToState As String
  Public SoldToZip As String
  Public SoldToCountry As String

  Public ContactFirstName As String
  Public ContactLastName As String
  Public ContactName As String
  Public ContactEMailAddress As String
  Public ContactPhoneNumber As String
  Public ContactFax As String
  Public Comment As String
  Public ShippingInstructions As String
  Public SpecialInstructions As String
  Public DiscountAmount As String
  Public InvoiceDiscountPercent As String
  Public PendingShippingCharges As String
  Public Currency As String
  Public ExchangeRate As String
  Public TaxCode As String
  Public Taxable As String
  Public TaxCategoryID As String
  Public ShipVia As String
  Public Carrier As String
  Public CarrierService As String
  Public FOB As String
  Public MethodOfPayment As String
  Public CheckOrCreditCardNumber As String
  Public CreditCardExpirationDate As String
  Public CreditCardExpirationMonth As String
  Public CreditCardExpirationYear As String
  Public CreditCardName As String
  Public CreditCardAddress As String
  Public CreditCardPostalCode As String
  Public AmtPaid As String
  Public SalesTax As String
  Public TotalAmount As String
  Public BuyerName As String
  Public TaxIncluded As String
  Public OrderWorkFlowStatus As String
  Public WarningMessage As String
  Public SkipMessage As String

  Public Class Payment
    Public CCAuthTime As String
    Public CCAuthAmount As String
    Public CCTransID As String
    Public CCAuthorizationCode As String

    ''' <summary>
    ''' Clones the payment and maps the clone against tbCreditCardAuthorization; the original
    ''' payment is not modified.
    ''' </summary>
    Public Function ApplyConversions(ByVal State As ImportState, ByVal InDatabase As Boolean) As Payment
      Dim Obj As Payment = MemberwiseClone()
      State.ApplyConversions(InDatabase, "tbCreditCardAuthorization", Obj)
      Return Obj
    End Function
  End Class

  ''' <summary>
  ''' Each numbered Charge element name feeds its own list, so Charge and Charge2 entries never mix.
  ''' The lists start empty rather than Nothing, so code can enumerate them even when no such
  ''' elements appear.
  ''' </summary>
  <XmlElement(ElementName:="Charge")> _
  Public Charges As New List(Of Charge)

  <XmlElement(ElementName:="Charge2")> _
  Public Charges2 As New List(Of Charge)
  <XmlElement(ElementName:="Charge3")> _
  Public Charges3 As New List(Of Charge)
  <XmlElement(ElementName:="Charge4")> _
  Public Charges4 As New List(Of Charge)
  <XmlElement(ElementName:="Charge5")> _
  Public Charges5 As New List(Of Charge)
  ''' <summary>
  ''' Shared base for Discount and Charge; both carry the same fields and differ only in their type
  ''' and the element names they are read from.
  ''' </summary>
  Public Class DiscountOrCharge
    Public Code As String
    Public Warehouse As String
    Public ProductClassID As String
    Public Description As String
    Public MethodOfHandling As String
    Public Amount As String
    Public Reference As String
    Public SpecialInstructions As String
    Public TaxCode As String
    Public Taxable As String

    ''' <summary>
    ''' Takes the table name from the caller because one class serves several kinds of records; the
    ''' clone keeps the runtime type, so cloning a Charge yields a Charge typed as DiscountOrCharge.
    ''' </summary>
    Public Function ApplyConversions(ByVal State As ImportState, ByVal InDatabase As Boolean, ByVal TableName As String) As DiscountOrCharge
      Dim Obj As DiscountOrCharge = MemberwiseClone()
      State.ApplyConversions(InDatabase, TableName, Obj)
      Return Obj
    End Function
  End Class
  Public Class Discount
    Inherits DiscountOrCharge
  End Class
  <XmlElement(ElementName:="Discount")> _
  Public Discounts As New List(Of Discount)
  <XmlElement(ElementName:="Discount2")> _
  Public Discounts2 As New List(Of Discount)
  <XmlElement(ElementName:="Discount3")> _
  Public Discounts3 As New List(Of Discount)
  <XmlElement(ElementName:="Discount4")> _
  Public Discounts4 As New List(Of Discount)
  <XmlElement(ElementName:="Discount5")> _
  Public Discounts5 As New List(Of Discount)
  Public Class Charge
    Inherits DiscountOrCharge
  End Class
  ''' <summary>
  ''' The Type attribute labels the entry and the element text becomes Value.
  ''' </summary>
  Public Class AdditionalInformation
    <XmlAttribute> Public Type As String
    <XmlText> Public Value As String
  End Class
  ''' <summary>
  ''' Unlike the charge and discount lists, this field has no initializer, so a newly constructed
  ''' Order holds Nothing here; the same holds for CustomFields, OrderLines and Payments.
  ''' </summary>
  <XmlElement(ElementName:="AdditionalInformation")> _
  Public AdditionalInformations As List(Of AdditionalInformation)

  <XmlElement(ElementName:="CustomField")> _
  Public CustomFields As List(Of CustomField)

  ''' <summary>
  ''' One order line; its charge, discount, additional-information and custom-field members mirror
  ''' the order-level ones but are read from the line's own child elements.
  ''' </summary>
  Public Class OrderLine
    Public LineID As String
    Public ParentLineID As String
    Public LineType As String
    Public BuyerProductID As String
    Public VendorProductID As String
    ''' <summary>
    ''' A line can carry several identifiers, each typed by its Type attribute, with the identifier
    ''' itself as the element text.
    ''' </summary>
    Public Class UniversalProductID
      <XmlAttribute> Public Type As String
      <XmlText> Public ID As String
    End Class
    <XmlElement(ElementName:="UniversalProductID")> _
    Public UniversalProductIDs As List(Of UniversalProductID)
    Public Warehouse As String
    Public DisplayQtyOrdered As String
    Public DisplayQtyScheduled As String
    Public DisplayQtyBackordered As String
    Public DisplayUnit As String
    Public ExtendedDisplayPrice As String
    Public DisplayPrice As String
    Public ExtendedBasePrice As String
    Public BasePrice As String
    Public PriceCode As String
    Public PriceUnit As String
    Public PriceUnitFactor As String
    Public PriceUnitFactorType As String
    Public LineDiscountPercent As String
    Public StoreLocation As String
    Public ShipToLocation As String
    Public Weight As String
    Public Length As String
    Public TaxCode As String
    Public Taxable As String
    Public Description As String
    Public SpecialInstructions As String
    Public Reference As String
    Public ProductClassID As String

    <XmlElement(ElementName:="Charge")> _
    Public Charges As New List(Of Charge)
    <XmlElement(ElementName:="Charge2")> _
    Public Charges2 As New List(Of Charge)
    <XmlElement(ElementName:="Charge3")> _
    Public Charges3 As New List(Of Charge)
    <XmlElement(ElementName:="Charge4")> _
    Public Charges4 As New List(Of Charge)
    <XmlElement(ElementName:="Charge5")> _
    Public Charges5 As New List(Of Charge)
    <XmlElement(ElementName:="Discount")> _
    Public Discounts As New List(Of Discount)
    <XmlElement(ElementName:="Discount2")> _
    Public Discounts2 As New List(Of Discount)
    <XmlElement(ElementName:="Discount3")> _
    Public Discounts3 As New List(Of Discount)
    <XmlElement(ElementName:="Discount4")> _
    Public Discounts4 As New List(Of Discount)
    <XmlElement(ElementName:="Discount5")> _
    Public Discounts5 As New List(Of Discount)
    ''' <summary>
    ''' Reuses the order-level AdditionalInformation type, so both levels parse the same
    ''' attribute-plus-text shape.
    ''' </summary>
    <XmlElement(ElementName:="AdditionalInformation")> _
    Public AdditionalInformations As List(Of Order.AdditionalInformation)

    <XmlElement(ElementName:="CustomField")> _
    Public CustomFields As List(Of CustomField)
    ''' <summary>
    ''' XmlIgnore keeps these out of XML in both directions; they hold links between lines and
    ''' bundle totals, and nothing in this class sets them. The Decimals start at 0 and the
    ''' references at Nothing.
    ''' </summary>
    <XmlIgnore> Public ParentLine As OrderLine
    <XmlIgnore> Public RefCount As Integer
    <XmlIgnore> Public BundleID As String
    <XmlIgnore> Public BundleParent As OrderLine
    <XmlIgnore> Public BundleTotalRegularAmount As Decimal
    <XmlIgnore> Public BundleTotalWebStoreAmount As Decimal

    Public Class LotSerial
      Public LotSerialNumber As string
      Public Qty As string
      Public Location As string
      Public Weight As string
      Public ExpDate As string
      Public Reference As string
      Public Specification As string
    End Class
    ''' <summary>
    ''' With no XmlElement attribute, lots and serials sit inside a LotSerials wrapper element as
    ''' LotSerial items.
    ''' </summary>
    Public LotSerials As list(Of LotSerial) 

    ''' <summary>
    ''' Maps a clone against tbOrderDetail. The shallow copy shares every list with the original and
    ''' copies ParentLine and BundleParent as references to the same original lines, not to
    ''' converted clones.
    ''' </summary>
    Public Function ApplyConversions(ByVal State As ImportState, ByVal InDatabase As Boolean) As OrderLine
      Dim Obj As OrderLine = MemberwiseClone()
      State.ApplyConversions(InDatabase, "tbOrderDetail", Obj)
      Return Obj
    End Function
  End Class
  
  ''' <summary>
  ''' Read from an OrderLines wrapper holding OrderLine items, unlike the flat Charge and Discount
  ''' elements.
  ''' </summary>
  Public OrderLines As List(Of OrderLine)

  ''' <summary>
  ''' Flat, repeated Payment elements sitting directly under Order.
  ''' </summary>
  <XmlElement(ElementName:="Payment")> _
  Public Payments As List(Of Payment)

  ''' <summary>
  ''' Tracks whether the transaction set is a GUIDED EDI transaction set.  This
  ''' is not output to the XML since it is EDI specific.
  ''' </summary>
  <XmlIgnore> Public GUIDEDITransactionSet As String

  ''' <summary>
  ''' Only tbOrders conversions run here; the clone shares OrderLines, Payments and every charge and
  ''' discount list with the original, so those must be converted item by item through their own
  ''' ApplyConversions.
  ''' </summary>
  Public Function ApplyConversions(ByVal State As ImportState, ByVal InDatabase As Boolean) As Order
    Dim Obj As Order = MemberwiseClone()
    State.ApplyConversions(InDatabase, "tbOrders", Obj)
    Return Obj
  End Function
End Class
End Namespace
