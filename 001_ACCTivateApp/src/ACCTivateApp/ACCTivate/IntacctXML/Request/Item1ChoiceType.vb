' Tells interestearnedaccountlabel (0) from interestearnedglaccount (1); IncludeInSchema False
' leaves this enum out of exported XML schemas.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request", IncludeInSchema:=False)> _
Public Enum Item1ChoiceType
	interestearnedaccountlabel
	interestearnedglaccount
End Enum
End Namespace
