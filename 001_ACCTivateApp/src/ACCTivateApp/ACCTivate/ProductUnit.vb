' Holds five single-letter String constants, S, P, W, L and V, shared through ProductUnit without
' any instance.
Option Strict Off
Option Explicit On
Namespace ACCTivateApp.ACCTivate
Public Class ProductUnit

    Public Const fbStandard As String = "S"
    Public Const fbProductSpecific As String = "P"
    Public Const fbWeight As String = "W"
    Public Const fbLength As String = "L"
    Public Const fbVariable As String = "V"

End Class
End Namespace
