Namespace ACCTivateApp.ACCTivate
''' <summary>
''' The parts of the program that a user's session is opened for.
''' </summary>
Public NotInheritable Class SessionInfo
    Public Enum MODULES
        EDI
    End Enum
End Class

''' <summary>
''' The screens a session is opened from, and the access a session is opened for.
''' </summary>
Public Enum SessionSources
    TrackAndTrace
End Enum

Public Enum SessionDemand
    QuickBooksRead
End Enum
End Namespace
