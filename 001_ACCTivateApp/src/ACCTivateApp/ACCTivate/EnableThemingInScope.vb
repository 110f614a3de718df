Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
  ''' <summary>
  ''' Controls created inside the scope draw with visual styles when Enable is set.
  ''' </summary>
  Public Class EnableThemingInScope
    Implements IDisposable

    Public Sub New(ByVal Enable As Boolean)
      If Enable AndAlso Not System.Windows.Forms.Application.RenderWithVisualStyles Then System.Windows.Forms.Application.EnableVisualStyles()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
  End Class

  Public Module WindowTheme
    Private Declare Unicode Function NativeSetWindowTheme Lib "uxtheme.dll" Alias "SetWindowTheme" (ByVal hWnd As IntPtr, ByVal SubAppName As String, ByVal SubIdList As String) As Integer

    ''' <summary>
    ''' Sets the theme a window draws with; empty names turn its theme off. Where the platform has
    ''' no theme library, the window keeps its look and 0 is returned.
    ''' </summary>
    Public Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal SubAppName As String, ByVal SubIdList As String) As Integer
      Try
        Return NativeSetWindowTheme(hWnd, SubAppName, SubIdList)
      Catch ex As DllNotFoundException
        Return 0
      End Try
    End Function
  End Module
End Namespace
