' Maps a CustomField element: its Name attribute fills Name and its text content fills Value.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange.XmlSchema
<XmlRoot(ElementName:="CustomField",Namespace:="http://www.acctivate.com/xmlschema/")> _
Public Class CustomField
  <XmlAttribute> Public Name As String
  <XmlText> Public Value As String
End Class
End Namespace
