Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange

   ''' <summary>
   ''' Holds customers in the format defined by the ACCTivate XML Schema base format: an Envelope
   ''' with a Customers element of Customer items.
   ''' </summary>
   <XmlRoot(ElementName:="Envelope", Namespace:="http://www.acctivate.com/xmlschema/")> Public Class CustomersFromXML
      Public Customers As List(Of XmlSchema.Customer)
   End Class

End Namespace
