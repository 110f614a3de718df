Namespace ACCTivateApp.ACCTivate.Tax
	''' <summary>
	''' Which amounts of an order a tax document reads and writes: ordered, scheduled (shipped-out)
	''' or the per-unit price.
	''' </summary>
	Public Enum FieldEnum
		Ordered
		Scheduled
		Price
	End Enum
End Namespace
