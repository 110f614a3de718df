' Panel that draws a solid border in the text-box border color across its whole window after each
' paint, but only while its border style is FixedSingle. The shared Control_DrawBorder gets a
' window device context through User32 GetDCEx, so the drawing covers the non-client area too. It
' releases that context when done.
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
Public Class PanelAcct
  Inherits System.Windows.Forms.Panel

  Protected Overrides Sub OnPaint(e As Windows.Forms.PaintEventArgs)
    MyBase.OnPaint(e)
    If BorderStyle = BorderStyle.FixedSingle Then
      Control_DrawBorder(Me)
    End If
  End Sub

  Public Shared Sub Control_DrawBorder(Ctrl As System.Windows.Forms.Control)
    If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return ' GetDCEx is in Windows' User32 only
    Dim borderColor As Color = AcctivateColors.TextBoxBorder
    Dim borderLineStyle As System.Windows.Forms.ButtonBorderStyle = System.Windows.Forms.ButtonBorderStyle.Solid
    Const DCX_CACHE = &H2
    Const DCX_WINDOW = &H1
    Const DCX_LOCKWINDOWUPDATE = &H400
    ' DCX_WINDOW gives a DC for the whole window rather than the client area, so a rectangle from
    ' Point.Empty with the control's Size spans the outer edge.
    Const flags As Integer = DCX_WINDOW Or DCX_CACHE Or DCX_LOCKWINDOWUPDATE
    Dim hdc As IntPtr = GetDCEx(Ctrl.Handle, IntPtr.Zero, flags)

    Try
      Using g As Graphics = Graphics.FromHdc(hdc)
        System.Windows.Forms.ControlPaint.DrawBorder(g, New Rectangle(Point.Empty, Ctrl.Size), borderColor, borderLineStyle)
      End Using
    Finally
      ReleaseDC(Ctrl.Handle, hdc)
    End Try
  End Sub

  <DllImport("User32.dll")>
  Private Shared Function GetDCEx(Handle As IntPtr, Region As IntPtr, flags As Integer) As IntPtr

  End Function

  <DllImport("User32.dll")>
  Private Shared Function ReleaseDC(Handle As IntPtr, hdc As IntPtr) As Integer

  End Function

End Class
End Namespace
