''' <summary>
''' Pairs a pending column table, wrapped for async completion, with a field-value list created
''' empty.
''' </summary>
Public Class FilterInfo
    Public FilterColumns As NotifyTaskCompletion(Of DataTable)
    Public FieldValueList As New ACCTivateApp.ACCTivate.FieldValueList
End Class
