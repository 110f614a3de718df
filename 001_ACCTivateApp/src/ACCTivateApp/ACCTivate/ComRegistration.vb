Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace ACCTivateApp.ACCTivate

''' <summary>
''' Called by the ComRegisterFunction and ComUnregisterFunction of each user control, so that
''' regasm also registers the control as an ActiveX control that VB6 forms can host.
''' </summary>
Public NotInheritable Class ComRegistration

    Private Sub New()
    End Sub

    Private Shared Function ClassKeyName(ByVal t As Type) As String
        Return "CLSID\" & t.GUID.ToString("B")
    End Function

    ''' <summary>
    ''' Adds the Control, MiscStatus, TypeLib and Version entries below the class key that regasm
    ''' has written.
    ''' </summary>
    Public Shared Sub RegisterControl(ByVal t As Type)
        Using ClassKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(ClassKeyName(t))
            ClassKey.CreateSubKey("Control").Close()
            Using MiscStatus As RegistryKey = ClassKey.CreateSubKey("MiscStatus")
                ' OLEMISC_RECOMPOSEONRESIZE, CANTLINKINSIDE, INSIDEOUT, ACTIVATEWHENVISIBLE and SETCLIENTSITEFIRST
                MiscStatus.SetValue("", "131457")
            End Using
            Using TypeLib As RegistryKey = ClassKey.CreateSubKey("TypeLib")
                TypeLib.SetValue("", Marshal.GetTypeLibGuidForAssembly(t.Assembly).ToString("B"))
            End Using
            Using Version As RegistryKey = ClassKey.CreateSubKey("Version")
                Dim AssemblyVersion As System.Version = t.Assembly.GetName().Version
                Version.SetValue("", AssemblyVersion.Major & "." & AssemblyVersion.Minor)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Removes what RegisterControl added; regasm removes the rest of the class key.
    ''' </summary>
    Public Shared Sub UnregisterControl(ByVal t As Type)
        Using ClassKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(ClassKeyName(t), True)
            If ClassKey Is Nothing Then Return
            For Each Name As String In {"Control", "MiscStatus", "TypeLib", "Version"}
                ClassKey.DeleteSubKeyTree(Name, False)
            Next
        End Using
    End Sub

End Class

End Namespace
