' Text box created inside a theming scope that swaps a 3D border for a single-line one. While the
' border is FixedSingle, it draws its custom border after each window message. Its background
' switches between window and control colors as it is enabled or disabled.
Namespace ACCTivateApp.ACCTivate
  Public Class TextBoxAcct
    Inherits System.Windows.Forms.TextBox

    Public Sub New()
      MyBase.New()
      Using New EnableThemingInScope(True)
        Me.CreateControl()
      End Using
      If BorderStyle = BorderStyle.Fixed3D Then
        BorderStyle = BorderStyle.FixedSingle
      End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
      MyBase.WndProc(m)
      If BorderStyle = BorderStyle.FixedSingle Then
        Control_DrawBorder(Me, m)
      End If
    End Sub

    Private Sub TextBoxAcct_EnabledChanged(sender As Object, e As System.EventArgs) Handles Me.EnabledChanged
      BackColor = If(Enabled, System.Drawing.SystemColors.Window, AcctivateColors.Control)
    End Sub

  End Class
End Namespace
