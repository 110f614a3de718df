' Forwards a string to Common.EscapeHTML, always passing False.
Namespace ACCTivateApp.ACCTivate
Public Class WebserviceUtilities

    Public Shared Function EscapeHTML(Str As String) As String
        EscapeHTML = Common.EscapeHTML(Str, False)
    End Function

End Class
End Namespace
