' Shows a vertical scrollbar on a DevExpress memo editor only when its text needs more height than
' the editor has. The text height is measured at the mask box width and expanded by the border
' painter to full editor bounds. That height is then compared with the control's height.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.Utils.Drawing

Namespace ACCTivateApp.ACCTivate
Public Class DevExpressUtilities
  Public Shared Sub SelectivelyShowVerticalScrollbar(MemoEdit As MemoEdit)
    Dim neededRect As Rectangle
    Using gCache As GraphicsCache = New GraphicsCache(MemoEdit.CreateGraphics)

      Dim vi As MemoEditViewInfo = MemoEdit.GetViewInfo()

      Dim textHeight = DirectCast(vi, IHeightAdaptable).CalcHeight(gCache, vi.MaskBoxRect.Width)

      Dim ap As ObjectInfoArgs = New ObjectInfoArgs()
      ap.Bounds = New Rectangle(0, 0, vi.ClientRect.Width, textHeight)
      neededRect = vi.BorderPainter.CalcBoundsByClientRectangle(ap)
    End Using

    ' For example, text that needs 120 pixels with borders in an 80-pixel editor gets a vertical
    ' scrollbar, while text that needs 60 pixels gets none.
    MemoEdit.Properties.ScrollBars = If(neededRect.Height > MemoEdit.Height, ScrollBars.Vertical, ScrollBars.None)
  End Sub

End Class
End Namespace
