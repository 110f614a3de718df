' Selects servicechargeaccountlabel (0) or servicechargeglaccount (1); IncludeInSchema False keeps
' it out of exported schemas.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request", IncludeInSchema:=False)> _
Public Enum ItemChoiceType19
	servicechargeaccountlabel
	servicechargeglaccount
End Enum
End Namespace
