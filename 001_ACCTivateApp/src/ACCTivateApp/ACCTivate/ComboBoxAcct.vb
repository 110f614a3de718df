' Combo box that creates its handle inside a theming scope, uses a flat style, draws its custom
' border after every window message, and switches its background between window and control colors
' as it is enabled or disabled.
Namespace ACCTivateApp.ACCTivate
  Public Class ComboBoxAcct
    Inherits System.Windows.Forms.ComboBox

    Public Sub New()
      MyBase.New()
      Using New EnableThemingInScope(True)
        Me.CreateControl()
        FlatStyle = FlatStyle.Flat
      End Using
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
      ' The base handler runs first so the border is painted over whatever default processing just
      ' drew.
      MyBase.WndProc(m)
      Control_DrawBorder(Me, m)
    End Sub

    Private Sub ComboBoxAcct_EnabledChanged(sender As Object, e As System.EventArgs) Handles Me.EnabledChanged
      BackColor = If(Enabled, System.Drawing.SystemColors.Window, AcctivateColors.Control)
    End Sub

  End Class
End Namespace
