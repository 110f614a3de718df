' Finds top-level windows through Win32 calls and identifies them by window class and by the
' executable of the process that owns them. FindWindows runs EnumWindows with a callback that
' collects every handle the filter accepts. FindWindowsByClassAndEXE filters by class name first.
' It then maps each match to its process through GetWindowThreadProcessId and compares that
' process's main module path with the given name, returning the first hit or IntPtr.Zero.
Imports System.Text
Imports System.Diagnostics
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
  Public Class WinHandles
    Private Declare Auto Function GetWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal uCmd As GetWindowType) As IntPtr
    Private Enum GetWindowType As UInteger

      GW_HWNDFIRST = 0
      GW_HWNDLAST = 1
      GW_HWNDNEXT = 2
      GW_HWNDPREV = 3
      GW_OWNER = 4
      GW_CHILD = 5
      GW_ENABLEDPOPUP = 6
    End Enum
    Public Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean

    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Private Shared Function EnumWindows(ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function GetClassName(ByVal hWnd As IntPtr, ByVal lpClassName As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer
    End Function

    Public Shared Function FindWindows(ByVal filter As EnumWindowsProc) As IEnumerable(Of IntPtr)
      Dim windowHandles As New List(Of IntPtr)

      EnumWindows(Function(wnd, param)
                    If filter(wnd, param) Then
                      windowHandles.Add(wnd)
                    End If

                    ' Returning True keeps EnumWindows going, so every top-level window is tested,
                    ' not just the first match.
                    Return True
                  End Function,
                  IntPtr.Zero)

      Return windowHandles
    End Function

    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Shared Function GetWindowThreadProcessId(ByVal handle As IntPtr, ByRef processId As Integer) As Integer
    End Function

    Private Shared Function ClassNameOf(ByVal hWnd As IntPtr) As String
      ' The buffer holds 256 characters; GetClassName truncates longer class names to fit.
      Dim className As New System.Text.StringBuilder("", 256)
      GetClassName(hWnd, className, className.Capacity)

      Return className.ToString
    End Function
    Public Shared Function FindWindowsByClassAndEXE(ByVal ClassName As String, ByVal EXEName As String) As IntPtr
      For Each wnd As IntPtr In FindWindows(Function(w, param) ClassNameOf(w).IsEqual(ClassName, True))
        If ModuleFileNameOf(wnd).IsEqual(EXEName, True) Then
          Return wnd
        End If
      Next

      Return IntPtr.Zero
    End Function

    Private Shared Function ProcessFromWindow(ByVal hWnd As IntPtr) As Process
      Dim processId As Integer = 0

      ' Fills processId with the id of the process that created the window.
      GetWindowThreadProcessId(hWnd, processId)

      Return Process.GetProcessById(processId)
    End Function

    Public Shared Function ModuleFileNameOf(ByVal hWnd As IntPtr) As String
      Using process = ProcessFromWindow(hWnd)

        ' MainModule.FileName is the full path of the executable, so EXEName is compared with a
        ' path, not a bare file name.
        Return process.MainModule.FileName
      End Using
    End Function
  End Class
End Namespace
