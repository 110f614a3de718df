Namespace GridExpander
	Public Enum GridExpanderDirection
		''' <summary>
		''' Zero, so an unset direction defaults to None.
		''' </summary>
		None = 0
		''' <summary>
		''' Expand so that the panel is added as a new column or row after the GridX or GridY of the GridExpaner control
		''' </summary>
		[Next] = 1
		''' <summary>
		''' Expand so that the panel is added as a new column or row before the GridX or GridY of the GridExpaner control
		''' </summary>
		Previous = 2

	End Enum
End Namespace
