' Three choices: bankaccountid is 0, batchkey is 1 and undepfundsacct is 2; kept out of schemas.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request", IncludeInSchema:=False)> _
Public Enum ItemChoiceType14
	bankaccountid
	batchkey
	undepfundsacct
End Enum
End Namespace
