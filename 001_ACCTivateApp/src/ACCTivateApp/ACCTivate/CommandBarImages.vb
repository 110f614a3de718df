Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Icon IDs of the command bar image set, by name.
''' </summary>
Public Enum CommandBarImages
    Icon_Report = CommandBarUtilities.ID_REPORT
End Enum
End Namespace
