Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Members have no explicit values, so None is 0 and each later member adds 1.
	''' </summary>
	Public Enum DBVObjectTypes
		None
		Column
		DBVFunction
		DBVIndex
		DBVObject_Company
		DBVStoredProcedure
		DBVUnkObject
		DBVView
		Data
		Database
		Index
		Record
		Table
		Trigger
	End Enum
End Namespace
