Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' The Begin methods and Cancel are Subs, so callers learn outcomes only from the loaded,
	''' failed and Exception events.
	''' </summary>
	Public Interface IItemsProviderAsync
		Sub BeginFetchCount()
		Sub BeginFetchRange(index As Integer, count As Integer)
		Sub Cancel()
		Event CountLoaded(count As Integer)
		Event CountLoadFailed()
		Event RangeLoaded(index As Integer, range As IList)
		Event RangeLoadFailed(index As Integer)
		Event Exception(ByVal ex As Exception)
	End Interface
End Namespace
