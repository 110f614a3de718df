' Same two members as Item1ChoiceType, but a separate type, so values need converting between
' them.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request", IncludeInSchema:=False)> _
Public Enum Item1ChoiceType1
	interestearnedaccountlabel
	interestearnedglaccount
End Enum
End Namespace
