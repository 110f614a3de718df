' Token categories, with End_Of_String as the first value, zero.
Namespace ACCTivateApp.ACCTivate
	Enum TokenType
		End_Of_String
		Number
		Variable
		[Operator]
		[Input]
	End Enum
End Namespace
