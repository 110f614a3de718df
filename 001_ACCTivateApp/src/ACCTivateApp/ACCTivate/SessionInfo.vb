Namespace ACCTivateApp.ACCTivate
''' <summary>
''' The parts of the program that a user's session is opened for.
''' </summary>
Public NotInheritable Class SessionInfo
    Public Enum MODULES
        EDI
    End Enum
End Class
End Namespace
