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

''' <summary>
''' Whether a session is opened inside a database transaction; kNotInTransaction, outside one.
''' </summary>
Public Enum EN_TRANSACTION
    kNotInTransaction
End Enum

Public Enum SessionDemand
    QuickBooksRead
End Enum

''' <summary>
''' The rights a session is opened with: OperatorPosition, those of the user's position.
''' </summary>
Public Enum AccessRights
    OperatorPosition
End Enum
End Namespace
