' Read-only, indexed access to orders read from XML; XmlIgnore keeps Count and the indexer out of
' serialized output.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IOrdersFromXML
		<XmlIgnore()> ReadOnly Property Count As Integer
		<XmlIgnore()> Default ReadOnly Property Orders(ByVal Index As Integer) As XmlSchema.Order
	End Interface
End Namespace
