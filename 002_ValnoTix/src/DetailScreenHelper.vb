Imports ACCTivateApp.ACCTivateAppInterfaces

''' <summary>
''' Shared look-ups for the detail screens' markup.
''' </summary>
Public NotInheritable Class DetailScreenHelper
    ''' <summary>
    ''' The panels a detail screen of ItemType shows: each shows the one panel of its own type.
    ''' </summary>
    Public Shared Function GetVisiblePanels(ItemType As DataPresentationTypes) As List(Of DataPresentationTypes)
        Return New List(Of DataPresentationTypes) From {ItemType}
    End Function
End Class
