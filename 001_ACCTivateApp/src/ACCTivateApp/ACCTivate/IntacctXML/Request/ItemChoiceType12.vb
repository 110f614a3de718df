' Selects bankaccountid (0) or glaccountkey (1); IncludeInSchema False excludes it from exported
' schemas.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request", IncludeInSchema:=False)> _
Public Enum ItemChoiceType12
	bankaccountid
	glaccountkey
End Enum
End Namespace
