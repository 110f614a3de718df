' Defines the XML shape of a shipment: orders, and packages that each hold shipped items, with
' every scalar carried as a string. XmlSerializer maps each public field to an element of the same
' name. The XmlArrayItem attributes name each list entry Order, Package or Item inside a wrapper
' element named after the field. XmlRoot gives each class its element name and shared namespace
' when it is the document root.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange.XmlSchema

  <XmlRoot(ElementName:="Shipment", Namespace:="http://www.acctivate.com/xmlschema/")>
  Public Class Shipment

    <XmlArrayItemAttribute(ElementName:="Order")>
    Public Orders As List(Of ShipmentOrder)

    <XmlArrayItemAttribute(ElementName:="Package")>
    Public Packages As List(Of ShipmentPackage)

    ''' <summary>
    ''' Because these are strings, numbers, dates and flags are written and read exactly as given,
    ''' with no conversion or validation.
    ''' </summary>
    Public Carrier As String
    Public CarrierService As String
    Public PackagingCode As String
    Public ShipmentDate As String
    Public ShipmentNumber As String
    Public WebShipmentID As String
    Public FreightCollect As String

  End Class

  <XmlRoot(ElementName:="Order", Namespace:="http://www.acctivate.com/xmlschema/")>
  Public Class ShipmentOrder
    Public WebOrderNumber As String
    Public WebOrderID As String
    Public OrderNumber As String
  End Class

  <XmlRoot(ElementName:="Package", Namespace:="http://www.acctivate.com/xmlschema/")>
  Public Class ShipmentPackage
    <XmlArrayItemAttribute(ElementName:="Item")>
    Public Items As List(Of ShipmentItem)

    Public AccountNumber As String
    Public CarrierPackageID As String
    Public CODAmount As String
    Public Comment As String
    Public DeclaredValue As String
    Public HandlingCharge As String
    Public Insured As String
    Public ShippingCharge As String
    Public Voided As String
    Public WebPackageID As String
    Public Weight As String

  End Class

  <XmlRoot(ElementName:="Item", Namespace:="http://www.acctivate.com/xmlschema/")>
  Public Class ShipmentItem
    ''' <summary>
    ''' These fields repeat the order identifiers on each item, so each item can be matched to its
    ''' order.
    ''' </summary>
    Public WebOrderNumber As String
    Public WebOrderID As String
    Public OrderNumber As String
    Public QtyShipped As String
    Public WebOrderLineID As String
    Public VendorProductID As String
  End Class

End Namespace
