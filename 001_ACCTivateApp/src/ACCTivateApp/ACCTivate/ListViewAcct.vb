' List view with the same theming setup, single-line border and handle-time skinning as the other
' list controls. It adds a public way to turn on the protected DoubleBuffered property and a
' Resized event raised on every resize.
Namespace ACCTivateApp.ACCTivate
  Public Class ListViewAcct
    Inherits System.Windows.Forms.ListView

    Public Sub New()
      MyBase.New()

      Using New EnableThemingInScope(True)
        Me.CreateControl()
      End Using
      BorderStyle = BorderStyle.FixedSingle
    End Sub

    Public Sub SetDoubleBuffered()
      DoubleBuffered = True
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
      MyBase.OnHandleCreated(e)
      SetWindowTheme(Handle, "", "")
      If CommandBarUtilities.HasSkinFramework() Then
        CommandBarUtilities.SkinFramework.ApplyWindow(Handle.ToInt32)
      End If
    End Sub

    ''' <summary>
    ''' Raised after the base OnResize, so handlers see the new size and standard Resize handlers
    ''' have already run.
    ''' </summary>
    Public Event Resized(sender As Object, events As EventArgs)
    Protected Overrides Sub OnResize(e As System.EventArgs)
      MyBase.OnResize(e)
      RaiseEvent Resized(Me, e)
    End Sub

  End Class
End Namespace
