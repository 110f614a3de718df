Namespace ACCTivateApp.ACCTivate
  ''' <summary>
  ''' Border drawing for controls that draw their own FixedSingle border from WndProc.
  ''' </summary>
  Public Module ControlBorders
    ''' <summary>
    ''' Draws the shared border color after the control has painted itself (WM_PAINT or WM_NCPAINT).
    ''' </summary>
    Public Sub Control_DrawBorder(Ctrl As System.Windows.Forms.Control, ByRef m As System.Windows.Forms.Message)
      Const WM_NCPAINT = &H85
      Const WM_PAINT = &HF
      If m.Msg = WM_PAINT OrElse m.Msg = WM_NCPAINT Then PanelAcct.Control_DrawBorder(Ctrl)
    End Sub
  End Module
End Namespace
