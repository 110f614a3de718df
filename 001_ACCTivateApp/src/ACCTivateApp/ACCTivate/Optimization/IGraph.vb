Namespace ACCTivateApp.ACCTivate.Optimization
	''' <summary>
	''' Weight and Distance are separate members over the same index pair, so an implementer may
	''' return different values for each.
	''' </summary>
	Public Interface IGraph
		ReadOnly Property VertexCount As Integer
		Function Weight(ByVal I As Integer, ByVal J As Integer) As Single
		Function Distance(ByVal I As Integer, ByVal J As Integer) As Single
		Function Edges(ByVal I As Integer) As Integer()
		Function EdgesSortedByDistance(ByVal I As Integer) As Integer()
	End Interface
End Namespace
