Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' The criteria form a mutable collection. Item takes an Object index, RemoveAt an Integer, and
	''' Exists a string Key, while Clone returns a separate IRptCriteria.
	''' </summary>
	Public Interface IRptCriteria
		Function Clone() As IRptCriteria
		Sub AddCriterion(Criterion As IRptCriterion)
		ReadOnly Property Count As Integer
		Function Exists(Key As String) As Boolean
		ReadOnly Property Item(Index As Object) As IRptCriterion
		Sub Remove(Criterion As IRptCriterion)
		Sub RemoveAll()
		Sub RemoveAt(Index As Integer)
	End Interface
End Namespace
