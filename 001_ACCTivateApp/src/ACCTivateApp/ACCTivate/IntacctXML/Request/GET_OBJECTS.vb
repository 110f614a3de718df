' Object names for requests in the intacct-request XML namespace. XmlSerializer writes each member
' as its own identifier text, so the spelling must match the schema exactly. Member order fixes
' the underlying integers from 0, so inserting a member renumbers every later one.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
 XmlType(Namespace:="http://www.inventory-vendor.example/xmlschema/intacct-request")> _
Public Enum GET_OBJECTS
	accountgroup
	apaccountlabel
	apterm
	araccountlabel
	arterm
	bankaccount
	bill
	contact
	project
	''' <summary>
	''' Brackets escape the reserved word Class; the serialized name is still class.
	''' </summary>
	[class]
	customer
	customerachinfo
	customerchargecard
	customerbankaccount
	department
	employee
	expensetypes
	glaccount
	statglaccount
	icitem
	stkittransaction
	ictransaction
	invoice
	location
	locationentity
	supdocfolder
	supdoc
	company_info
	trxcurrencies
	journal
	popricelist
	csnhistory
	locationgroup
	vsoepricelist
	potransaction
	pricelistitem
	productline
	recurbill
	recurinvoice
	renewalmacro
	reportingperiod
	revrecschedule
	revrecscheduleentry
	sopricelist
	sotransaction
	recursotransaction
	recurringgltransaction
	recurringstatgltrans
	subscription
	territory
	vendor
	warehouse
	taxdetail
	taxschedule
	taxscheduledetail
	taxschedulemap
	appaymentrequest
	timesheet
	task
	projecttype
	projectstatus
	timetype
	allocation
	cctransaction
	vsoeallocation
	earningtype
	employeerate
End Enum
End Namespace
