Imports ACCTivateApp.ACCTivate.DataExchange.XmlSchema
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange

   ''' <summary>
   ''' This class holds orders in the format defined by the ACCTivate XML Schema base format.
   ''' </summary>
   ''' <remarks></remarks>
   <XmlRoot(ElementName:="Envelope", Namespace:="http://www.acctivate.com/xmlschema/")> Public Class OrdersFromXML
      Implements IOrdersFromXML

      ''' <summary>
      ''' Holds the order elements read from the Envelope root in the schema namespace.
      ''' </summary>
      Public Orders As List(Of XmlSchema.Order)

      ''' <summary>
      ''' The interface members are ignored by the serializer, so Orders is the only serialized
      ''' data.
      ''' </summary>
      <XmlIgnore()> _
      Private ReadOnly Property IOrdersFromXML_Count() As Integer Implements IOrdersFromXML.Count
         Get
            Return Me.Orders.Count
         End Get
      End Property

      <XmlIgnore()> _
      Private ReadOnly Property IOrdersFromXML_Orders(ByVal Index As Integer) As XmlSchema.Order Implements IOrdersFromXML.Orders
         Get
            Return Me.Orders(Index)
         End Get
      End Property
   End Class

End Namespace
