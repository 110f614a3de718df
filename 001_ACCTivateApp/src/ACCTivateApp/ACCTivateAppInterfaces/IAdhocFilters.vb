Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' An index-addressed collection of IAdhocFilter. Unlike a single filter, its AsExpression is
	''' read-only, and CopyFrom takes another IAdhocFilters.
	''' </summary>
	Public Interface IAdhocFilters
		Sub Add(ByVal Filter As IAdhocFilter)
		Sub Clear()
		ReadOnly Property Count As Integer
		Sub Remove(ByVal Filter As IAdhocFilter)
		Sub RemoveAt(ByVal Index As Integer)
		ReadOnly Property AsExpression As Object
		Sub SetAt(ByVal Index As Integer, ByVal Filter As IAdhocFilter)
		Function Item(ByVal Index As Integer) As IAdhocFilter
		Sub CopyFrom(Filters As IAdhocFilters)
	End Interface
End Namespace
