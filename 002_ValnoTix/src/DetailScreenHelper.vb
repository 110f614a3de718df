Imports ACCTivateApp.ACCTivateAppInterfaces

''' <summary>
''' Shared look-ups for the detail screens' markup.
''' </summary>
Public NotInheritable Class DetailScreenHelper
    ''' <summary>
    ''' The panels a detail screen of ItemType shows: the types of record it lists beside the
    ''' record itself (the same as its timeline offers).
    ''' </summary>
    Public Shared Function GetVisiblePanels(ItemType As DataPresentationTypes) As List(Of DataPresentationTypes)
        Return New List(Of DataPresentationTypes) From {ItemType}
    End Function
End Class
