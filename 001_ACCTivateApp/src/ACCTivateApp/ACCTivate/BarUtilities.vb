' Shared integer constants numbered consecutively from 0 to 12 that identify bar commands such as
' new, save, undo, email, attachments and print; the class holds no state or behaviour.
Namespace ACCTivateApp.ACCTivate
Public Class BarUtilities

    Public Const ID_NEW As Integer = 0
    Public Const ID_COPY As Integer = 1
    Public Const ID_EDIT As Integer = 2
    Public Const ID_DELETE As Integer = 3
    Public Const ID_SAVE As Integer = 4
    Public Const ID_UNDO As Integer = 5
    Public Const ID_REFRESH As Integer = 6
    Public Const ID_ACTIVITIES_ACTIVITY_NEW As Integer = 7
    Public Const ID_EMAIL As Integer = 8
    Public Const ID_ATTACHMENTS As Integer = 9
    Public Const ID_ATTACHMENTS_ATTACH As Integer = 10
    Public Const ID_ATTACHMENTS_VIEW As Integer = 11
    Public Const ID_PRINT As Integer = 12

End Class
End Namespace
