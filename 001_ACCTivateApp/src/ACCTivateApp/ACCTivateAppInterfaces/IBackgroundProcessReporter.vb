Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IBackgroundProcessReporter
		ReadOnly Property Completed As Boolean
		''' <summary>
		''' The result comes back through a ByRef Object, so callers must cast it.
		''' </summary>
		Sub GetResult(ByRef Result As Object)
		ReadOnly Property ProgressReporter As IProgressReporter
		ReadOnly Property Log As IDataExchangeLog
		ReadOnly Property Canceled As Boolean
		ReadOnly Property Running As Boolean
		ReadOnly Property ProgressMessage As String
		ReadOnly Property ProgressPercent As Integer
		ReadOnly Property LogRowCount As Integer
		''' <summary>
		''' Reads one log row into five ByRef outputs. GetLogRowValue reads a single column by name
		''' instead, and LogRowCount gives the number of rows.
		''' </summary>
		Sub GetLogRow(RowIndex As Integer, ByRef Time As Date, ByRef Line As String, ByRef Note As String, ByRef Type As Integer, ByRef Ex As Exception)
		Function GetLogRowValue(RowIndex As Integer, ColumnName As String) As Object
		ReadOnly Property Questions As IQuestions
		Sub Retry()
	End Interface
End Namespace
