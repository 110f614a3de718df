' Tool strip with the control background color and a custom renderer. The renderer lets the
' professional renderer draw first, then paints the background fill and a solid border over it in
' the button-face color.
Namespace ACCTivateApp.ACCTivate
  Public Class ToolStripAcct
    Inherits System.Windows.Forms.ToolStrip

    Public Sub New()
      MyBase.New()
      BackColor = AcctivateColors.Control
      RenderMode = Windows.Forms.ToolStripRenderMode.ManagerRenderMode
      Renderer = New ToolStripRendererAcct()


    End Sub

  End Class

  Public Class ToolStripRendererAcct
    Inherits System.Windows.Forms.ToolStripProfessionalRenderer

    Public Sub New()
      MyBase.New()
    End Sub

    Protected Overrides Sub OnRenderToolStripBorder(e As System.Windows.Forms.ToolStripRenderEventArgs)
      MyBase.OnRenderToolStripBorder(e)

      ' The border is drawn over the professional renderer's own border, so only this button-face
      ' outline shows.
      ControlPaint.DrawBorder(e.Graphics, e.AffectedBounds, AcctivateColors.ButtonFace, ButtonBorderStyle.Solid)

    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(e As System.Windows.Forms.ToolStripRenderEventArgs)
      MyBase.OnRenderToolStripBackground(e)
      ' The brush is disposed on each paint, as this runs for every background render.
      Using myBrush As New SolidBrush(AcctivateColors.ButtonFace)
        e.Graphics.FillRectangle(myBrush, e.AffectedBounds)

      End Using

    End Sub

  End Class
End Namespace
