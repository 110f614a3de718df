Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IInventoryLotSerial
		ReadOnly Property GUIDINVLotSerial As String
		ReadOnly Property GUIDProduct As String
		Property Number As String
		ReadOnly Property ExpirationDate As Object
		''' <summary>
		''' ExpirationDate is read as Object and changed only through SetExpirationDate.
		''' </summary>
		Sub SetExpirationDate(ByVal Value As Object)
		Property Reference As String
		Property Specification As String
		Property Location As String
		''' <summary>
		''' Takes a caller-supplied ArrayList and returns nothing.
		''' </summary>
		Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
	End Interface
End Namespace
