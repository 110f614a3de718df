#Region " Imports "

Imports ACCTivateApp
Imports System.ComponentModel

#End Region

#Region "ITimelineViewModel"
''' <summary>
''' Interface exposed by objects that have a timeline property
''' </summary>
Friend Interface ITimelineViewModel

    ReadOnly Property Timeline() As NotifyTaskCompletionCollection

    ReadOnly Property TimelineTypes() As TimelineTypeList
    ''' <summary>
    ''' Filter and search text are settable, unlike Timeline and TimelineTypes.
    ''' </summary>
    Property TimelineTypeFilter() As List(Of String)
    Property TimelineLookFor() As String

    Sub QueryTimeline()

End Interface

#End Region
