' Describes a customer record, with nested ship-to locations and contacts, in the shape
' XmlSerializer maps to and from XML. Every scalar is a String, so element text is kept verbatim
' and a missing element leaves its field Nothing. Each ApplyConversions method shallow-copies its
' object and passes the copy, with a table name and the InDatabase flag, to
' ImportState.ApplyConversions, so the original stays untouched. The Customer-level call does not
' descend into ShipTos or Contacts; each nested item has its own ApplyConversions, which must be
' called per item.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange.XmlSchema
<XmlRoot(ElementName:="Customer",Namespace:="http://www.acctivate.com/xmlschema/")> _
Public Class Customer
  Public TemplateID As String
  Public WebCustomerID As String
  Public SyncAsCustomerID As String
  Public CustId As String 
  Public CompanyName As String 
  Public Name As String 
  Public Address As String 
  Public Address2 As String 
  Public Address3 As String 
  Public Address4 As String 
  Public City As String 
  Public State As String 
  Public Zip As String 
  Public Country As String 
  Public Phone As String 
  Public PhoneDesc As String 
  Public Fax As String 
  Public FaxDesc As String 
  Public Mobile As String
  Public MobileDesc As String
  Public Pager As String
  Public PagerDesc As String
  Public Email As String 
  Public EmailDesc As String 
  Public AltPhone As String 
  Public AltPhoneDesc As String 
  Public StateSalesTaxId As String 
  ''' <summary>
  ''' CreditLimit, CreditHold and the other numeric or flag-like values stay as text here; nothing
  ''' in this class parses or validates them.
  ''' </summary>
  Public CreditLimit As String 
  Public CreditHold As String 
  Public Status As String 
  Public Salutation As String
  Public FirstName As String
  Public MiddleName As String
  Public LastName As String
  Public Suffix As String
  Public Comment As String
  Public PopupNotes As String
  Public SalespersonId As String 
  Public TaxCode As String 
  Public CustomerType As String
  Public TermsCode As String 
  Public CCNumber As String 
    Public CCExpDate As String
    Public CCExpMonth as String
    Public CCExpYear as String
  Public CCName As String 
  Public CCAddress As String 
  Public CCPostalCode As String
  Public PreferredPaymentMethod As String 
  Public AccountNumber As String 
  Public TaxIncluded As String 
  Public Currency As String 
  Public WebAddress As String
  Public DateOpened As String
  Public LastCreditReview As String
  Public OwnershipStyle As String
  Public AnnualSales As String
  Public CreditRating As String
  Public CreditRatingSource As String
  Public ClosingAgeHistory As String
  Public PriceCode As String
  Public TradeDiscountPct As String
  Public InvoiceText As String
  Public Login As String
  Public Password As String
  Public DefaultReference As String
  Public DefaultReference2 As String
  Public AlternateCustomerID As String
  Public MarketingCode As String
  Public TradingPartner As String
  Public BranchId As String 
  Public ReferredBy As String 
  Public ReferredByType As String 
  Public DefaultShipToLocationID As string
  Public DefaultSoldToLocationID  As string
  
  ''' <summary>
  ''' XmlElement with the singular name makes each CustomField a repeated direct child of Customer,
  ''' rather than an item inside a CustomFields wrapper element.
  ''' </summary>
  <XmlElement(ElementName:="CustomField")> _
  Public CustomFields As List(Of CustomField)

  Public Class Contact
    Public ContactId As String 
    Public Name As String 
    Public Title As String 
    Public Phone As String 
    Public PhoneDesc As String
    Public Fax As String 
    Public FaxDesc As String 
    Public Email As String 
    Public EmailDesc As String 
    Public AltPhone As String 
    Public AltPhoneDesc As String
    Public Mobile As String
    Public MobileDesc As String
    Public Pager As String
    Public PagerDesc As String
    Public Status As String 

    ''' <summary>
    ''' Clones this contact and hands the clone to State.ApplyConversions under the
    ''' tbCustomerContact table name; the return value, not this instance, carries any changes.
    ''' </summary>
    Public Function ApplyConversions(ByVal State As ImportState, ByVal InDatabase As Boolean) As Contact
      Dim Obj As Contact = MemberwiseClone()
      State.ApplyConversions(InDatabase, "tbCustomerContact", Obj)
      Return Obj
    End Function
  End Class

  Public Class ShipTo
    Public LocationID As String
    Public LocationName As String
    Public Address1 As String
    Public Address2 As String
    Public Address3 As String
    Public Address4 As String
    Public City As String
    Public State As String
    Public Zip As String
    Public Country As String
    Public Attn As String  
    Public TaxCategoryID As String
    Public Phone As String 
    Public PhoneDesc As String 
    Public Fax As String 
    Public FaxDesc As String 
    Public Email As String 
    Public EmailDesc As String 
    Public AltPhone As String 
    Public AltPhoneDesc As String 
    Public Mobile As String
    Public MobileDesc As String
    Public Pager As String
    Public PagerDesc As String
    Public Status As String 
    Public [Default] As String 
    Public Comment As String
    Public PopupNotes As String 
    Public MapReference As String 
    Public Distance As String 
    Public Routing As String 
    Public SpecialInstructions As String 
    Public ShippingInstructions As String 
    Public HoldShipments As String 
    Public HoldFromDate As String  
    Public HoldToDate As String  
    Public Comment2 As String 
    Public ShipVia As String 
    Public FOB As String 
    Public DefaultJobNumber As String 
    Public IsDistributionCenter As String 
    Public DistributionCenter As String 
    Public WarehouseID As String 
    Public Route As String 
    Public StopNumber As String 

    ''' <summary>
    ''' Applies two table mappings to one clone in a fixed order, tbCustomerShip then
    ''' tbCustomerShipToInfo, so the second pass sees whatever the first changed on the same object.
    ''' </summary>
    Public Function ApplyConversions(ByVal State As ImportState, ByVal InDatabase As Boolean) As ShipTo
      Dim Obj As ShipTo = MemberwiseClone()
      State.ApplyConversions(InDatabase, "tbCustomerShip", Obj)
      State.ApplyConversions(InDatabase, "tbCustomerShipToInfo", Obj)
      Return Obj
    End Function
  End Class
  ''' <summary>
  ''' Without an XmlElement attribute these lists serialize as ShipTos and Contacts wrapper elements
  ''' that hold ShipTo and Contact items.
  ''' </summary>
  Public ShipTos As List(Of ShipTo)
  Public Contacts As List(Of Contact)

  Public Function ApplyConversions(ByVal State As ImportState, ByVal InDatabase As Boolean) As Customer
    ' MemberwiseClone copies field references, so the clone shares the ShipTos, Contacts and
    ' CustomFields lists with this object; string fields can still be reassigned on the clone
    ' without affecting the original.
    Dim Obj As Customer = MemberwiseClone()
    State.ApplyConversions(InDatabase, "tbCustomer", Obj)
    ' Runs after tbCustomer on the same clone, so it sees any values the first mapping changed.
    State.ApplyConversions(InDatabase, "tbCustomerInfo", Obj)
    Return Obj
  End Function
End Class
End Namespace
