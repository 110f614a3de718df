' Registers or unregisters a COM DLL by running regsvr32 silently and waiting for it to finish.
Imports Microsoft.Win32

Namespace ACCTivateApp.ACCTivate
Public Class DLLRegister
    Public Shared Sub DllRegisterServer(ByVal DllName As String)
        ' Embedded quotes are stripped so the path stays one quoted argument. The trailing True
        ' makes Shell block until regsvr32 exits, and /s suppresses its dialogs.
        Shell("regsvr32 /s """ & Replace(DllName, """", "") & """", vbHide, True)
    End Sub

    Public Shared Sub DllUnregisterServer(ByVal DllName As String)
        Shell("regsvr32 /u /s """ & Replace(DllName, """", "") & """", vbHide, True)
    End Sub

End Class
End Namespace
