Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IProgressTracker
		''' <summary>
		''' Subprogress is optional and is Nothing when omitted. The nested tracker can also be read
		''' or replaced through the Subprogress property below.
		''' </summary>
		Sub IncrementProgress(Optional Subprogress As ACCTivate.ProgressTracker = Nothing)
		Property Subprogress As ACCTivate.ProgressTracker
		ReadOnly Property Message As String
		ReadOnly Property Percent As Integer
		ReadOnly Property Position As Integer
		ReadOnly Property Total As Integer
	End Interface
End Namespace
