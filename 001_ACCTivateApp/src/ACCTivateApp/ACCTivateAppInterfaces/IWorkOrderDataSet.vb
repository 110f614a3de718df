Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Resync takes no arguments, and Table is an untyped Object.
	''' </summary>
	Public Interface IWorkOrderDataSet
		Sub Resync()
		ReadOnly Property Table As Object
		''' <summary>
		''' GetWorkOrderReferences returns its result through a ByRef Object parameter, while
		''' GetDataRow returns its result directly.
		''' </summary>
		Sub GetWorkOrderReferences(GUIDProductWarehouse As String, ByRef Result As Object)
		Function GetDataRow(GUIDProductWarehouse As String) As Object
	End Interface
End Namespace
