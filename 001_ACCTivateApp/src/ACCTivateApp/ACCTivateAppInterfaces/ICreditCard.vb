Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface ICreditCard
		Property Address As String
		Property CVV As String
		Property ExpirationMonth As Integer
		Property ExpirationYear As Integer
		''' <summary>
		''' ExpirationDate is read-only and a String; callers set ExpirationMonth and ExpirationYear
		''' as Integers instead.
		''' </summary>
		ReadOnly Property ExpirationDate As String
		Property NameOnCard As String
		Property Number As String
		Property PostalCode As String
	End Interface
End Namespace
