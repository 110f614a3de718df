' Third distinct service-charge pair type; values 0 and 1 match ItemChoiceType19, but the types
' differ.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request", IncludeInSchema:=False)> _
Public Enum ItemChoiceType21
	servicechargeaccountlabel
	servicechargeglaccount
End Enum
End Namespace
