' Exception that OpenForReading throws when a file does not start with an ISA header.
Namespace ACCTivateApp.ACCTivate.EDI
Public Class X12FormatException
    Inherits Exception
    Public Sub New()
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
End Namespace
