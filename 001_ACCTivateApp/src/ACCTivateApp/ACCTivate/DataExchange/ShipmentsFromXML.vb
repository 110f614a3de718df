' Parses an Envelope root element into a ShipmentsFromXML by building an XmlSerializer for that
' type and returning its result, whose Shipments list holds the XmlSchema.Shipment records it
' found.
Imports ACCTivateApp.ACCTivate.DataExchange.XmlSchema
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange
<XmlRoot(ElementName:="Envelope",Namespace:="http://www.acctivate.com/xmlschema/")> _
Public Class ShipmentsFromXML
  Public Shipments As List(Of XmlSchema.Shipment)
  
  Public Shared Function Deserialize(ByVal XmlReader As System.Xml.XmlReader) As ShipmentsFromXML
    Dim Serializer As New XmlSerializer(GetType(ShipmentsFromXML))
    Return Serializer.Deserialize(XmlReader)
  End Function
End Class
End Namespace
