Imports System.Windows

''' <summary>
''' The shared dictionary of PresentationResources.xaml. The screens load their XAML before they
''' join a window, so their StaticResource references are found only in the application's
''' resources; a Windows Forms host has no WPF Application, so one is made for them.
''' </summary>
Partial Public Class PresentationResources
    Inherits ResourceDictionary

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Shared Sub AddToApplication()
        If Application.Current Is Nothing Then
            Dim App As New Application With {.ShutdownMode = ShutdownMode.OnExplicitShutdown}
        End If
        If Not Application.Current.Resources.MergedDictionaries.OfType(Of PresentationResources).Any Then
            Application.Current.Resources.MergedDictionaries.Add(New PresentationResources())
        End If
    End Sub
End Class
