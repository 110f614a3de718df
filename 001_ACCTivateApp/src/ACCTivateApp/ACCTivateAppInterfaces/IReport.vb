Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IReport
		ReadOnly Property PaperSize As Integer
		''' <summary>
		''' The three Boolean flags choose how the criteria are gathered. The result is an array of
		''' IRptSelectionCriterion rather than an IRptCriteria collection.
		''' </summary>
		Function GetSelectionCriteria(ByVal UseExistingValues As Boolean, ByVal MissingValuesOnly As Boolean, ByVal UseDefaults As Boolean) As IRptSelectionCriterion()
		Function GetTables() As IRptTable()
		Function GetTableFields(ByVal TableIndex As Integer) As IRptTableField()
		Function GetParameterByName(ByVal ReportName As String, ByVal Name As String) As IRptParameter
		Function GetParameter(ByVal Index As Integer) As IRptParameter
		ReadOnly Property ReportSettings As IReportSettings
		''' <summary>
		''' CrystalReport is typed as Object, so callers cast it themselves to use it.
		''' </summary>
		ReadOnly Property CrystalReport As Object
		Property Criteria As IRptCriteria
		''' <summary>
		''' Landscape and Portrait are separate read-only flags here, while IReportSettings lets
		''' both be set.
		''' </summary>
		ReadOnly Property Landscape As Boolean
		ReadOnly Property Portrait As Boolean
	End Interface
End Namespace
