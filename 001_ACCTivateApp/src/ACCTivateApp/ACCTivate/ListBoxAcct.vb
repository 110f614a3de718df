' List box created inside a theming scope with a single-line border. Once its native handle
' exists, it calls SetWindowTheme and applies the skin framework when one is present.
Namespace ACCTivateApp.ACCTivate
  Public Class ListBoxAcct
    Inherits System.Windows.Forms.ListBox

    Public Sub New()
      MyBase.New()
      Using New EnableThemingInScope(True)
        Me.CreateControl()
      End Using
      BorderStyle = BorderStyle.FixedSingle
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
      MyBase.OnHandleCreated(e)
      SetWindowTheme(Handle, "", "")
      If CommandBarUtilities.HasSkinFramework() Then
        CommandBarUtilities.SkinFramework.ApplyWindow(Handle.ToInt32)
      End If
    End Sub

  End Class
End Namespace
