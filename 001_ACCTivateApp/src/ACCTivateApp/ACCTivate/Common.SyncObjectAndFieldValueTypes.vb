Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ADODB
Imports Microsoft.Win32
Imports System.Xml.XPath
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
Namespace ACCTivateApp.ACCTivate
	''' <summary>
	''' Members are numbered from zero in declared order. Inserting or reordering members changes
	''' the numbers of the later ones.
	''' </summary>
	Public Enum SyncObjectTypes
		''' <summary>
		''' sotUnknown is 0, so it is also the value of any SyncObjectTypes variable that was never
		''' assigned.
		''' </summary>
		sotUnknown
		sotClass
		sotCustomer
		sotCustomerType
		sotEmployee
		sotGLAccount
		sotInvoice
		sotJournal
		sotCustomerPayment
		sotPaymentMethod
		sotPOInvoice
		sotSalespersonInfo
		sotTaxCategory
		sotTaxCode
		sotTaxID
		sotTermsCode
		sotVendor
		sotVendorType
		sotOtherName
	End Enum

	''' <summary>
	''' Only the first four members have their own values, 0 to 3. Every later member is an alias
	''' equal to one of them, so Text, Character and ValueTypeCSVString all equal KeysAndValues (3).
	''' </summary>
	Public Enum FieldValueType
		SQLValuesOnly
		SQLKeysAndValues
		ValuesOnly
		KeysAndValues
		Constant = ValuesOnly
		ConstantKeyValue = KeysAndValues
		''' <summary>
		''' Aliases cannot be told apart from their base member at run time. A Select Case on SQL
		''' and Query matches the same value, 0.
		''' </summary>
		SQL = SQLValuesOnly
		SQLKeyValue = SQLKeysAndValues
		Query = SQLValuesOnly
		ValueTypeQuery = SQLValuesOnly
		Text = KeysAndValues
		Character = KeysAndValues
		ValueTypeCSVString = KeysAndValues
		List = ValuesOnly
		Multiple = ValuesOnly
		ValueTypeBoolean = ValuesOnly
	End Enum

End Namespace
