Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Ordered button collection with index-based access, GUID lookup and reordering.
	''' </summary>
	Public Interface IDocumentManagementBar
		Property Session As ISession
		ReadOnly Property Count As Integer
		ReadOnly Property Item(Index As Integer) As IDocumentManagementButton
		Sub Clear()
		Function NewButton() As IDocumentManagementButton
		Sub Add(Button As IDocumentManagementButton)
		Sub RemoveAt(Index As Integer)
		Function FindByGUID(GUID As String) As IDocumentManagementButton
		Function IndexOf(Button As IDocumentManagementButton) As Integer
		''' <summary>
		''' ButtonSetIndexOf moves a button to NewIndex, and IndexOf reports a button's Integer
		''' position.
		''' </summary>
		Sub ButtonSetIndexOf(Button As IDocumentManagementButton, NewIndex As Integer)
		''' <summary>
		''' Takes the target bar as Object, so the UI control type is not fixed by this contract.
		''' </summary>
		Sub CreateButtons(ButtonBar As Object)
	End Interface
End Namespace
