' Another distinct accountlabel (0) and glaccountno (1) pair, not interchangeable with
' ItemChoiceType or ItemChoiceType11.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request", IncludeInSchema:=False)> _
Public Enum ItemChoiceType18
	accountlabel
	glaccountno
End Enum
End Namespace
