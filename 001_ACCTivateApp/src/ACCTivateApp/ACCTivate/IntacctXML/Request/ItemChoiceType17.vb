' Selects accountgroup (0) or itemtaxgroup (1); serialized by member name, excluded from schemas.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request", IncludeInSchema:=False)> _
Public Enum ItemChoiceType17
	accountgroup
	itemtaxgroup
End Enum
End Namespace
