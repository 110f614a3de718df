' Draws a Label-derived control as a filled, bordered rounded rectangle with its text on top.
' OnPaint does all of the drawing itself instead of calling the base label painting. The outline
' is a GraphicsPath cached in m_Path and built on the next paint when missing. Setting
' BorderRadius or resizing disposes and clears it, so the following OnPaint rebuilds it at the
' current size. The color setters only force a repaint, because colors are applied on each paint
' and are not stored in the path. The shared RoundedRectangle builds the outline from four quarter
' arcs joined by straight lines.
Imports System.Drawing.Drawing2D

Namespace ACCTivateApp.ACCTivate
Public Class RoundedLabel
  Inherits Label

  Protected m_BorderColor As Color = SystemColors.WindowText
  Protected m_BorderBackColor As Color = SystemColors.Window
  Protected m_BorderRadius As Integer = 4
  ''' <summary>
  ''' Cached outline in client coordinates; Nothing means OnPaint must build it again.
  ''' </summary>
  Protected m_Path As GraphicsPath

  Public Property BorderColor As Color
    Get
      Return m_BorderColor
    End Get
    Set(value As Color)
      m_BorderColor = value
      ' Refresh invalidates and repaints at once so the new color shows right away; the cached
      ' path stays valid because it holds no color.
      MyBase.Refresh()
    End Set
  End Property

  Public Property BorderBackColor As Color
    Get
      Return m_BorderBackColor
    End Get
    Set(value As Color)
      m_BorderBackColor = value
      MyBase.Refresh()
    End Set
  End Property

  Public Property BorderRadius As Integer
    Get
      Return m_BorderRadius
    End Get
    Set(value As Integer)
      m_BorderRadius = value
      ' The path's shape depends on the radius, so it is disposed and cleared here and rebuilt by
      ' the next OnPaint.
      If m_Path IsNot Nothing Then m_Path.Dispose()
      m_Path = Nothing
      MyBase.Refresh()
    End Set
  End Property

  Protected Overrides Sub OnPaint(e As PaintEventArgs)
    ' Flags starts at zero, and the Select adds one vertical and one horizontal flag matching
    ' TextAlign; for example, MiddleRight gives VerticalCenter Or Right.
    Dim Flags As TextFormatFlags
    Select Case TextAlign
      Case ContentAlignment.BottomCenter
        Flags = Flags Or TextFormatFlags.Bottom Or TextFormatFlags.HorizontalCenter
      Case ContentAlignment.BottomLeft
        Flags = Flags Or TextFormatFlags.Bottom Or TextFormatFlags.Left
      Case ContentAlignment.BottomRight
        Flags = Flags Or TextFormatFlags.Bottom Or TextFormatFlags.Right
      Case ContentAlignment.MiddleCenter
        Flags = Flags Or TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter
      Case ContentAlignment.MiddleLeft
        Flags = Flags Or TextFormatFlags.VerticalCenter Or TextFormatFlags.Left
      Case ContentAlignment.MiddleRight
        Flags = Flags Or TextFormatFlags.VerticalCenter Or TextFormatFlags.Right
      Case ContentAlignment.TopCenter
        Flags = Flags Or TextFormatFlags.Top Or TextFormatFlags.HorizontalCenter
      Case ContentAlignment.TopLeft
        Flags = Flags Or TextFormatFlags.Top Or TextFormatFlags.Left
      Case ContentAlignment.TopRight
        Flags = Flags Or TextFormatFlags.Top Or TextFormatFlags.Right
    End Select
    ' Text wraps only when the label is not auto-sized. NoClipping lets text run past the padded
    ' rectangle rather than being cut off.
    If Not AutoSize Then Flags = Flags Or TextFormatFlags.WordBreak
    If AutoEllipsis Then Flags = Flags Or TextFormatFlags.EndEllipsis
    Flags = Flags Or TextFormatFlags.NoClipping
    ' The whole client area is filled with BackColor first, so the corners left outside the
    ' rounded path show BackColor.
    Using BackBrush As New SolidBrush(MyBase.BackColor)
      e.Graphics.FillRectangle(BackBrush, MyBase.DisplayRectangle)
    End Using
    e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
    ' A radius of zero or less gives a plain rectangle; otherwise the path is built from arcs.
    If m_Path Is Nothing AndAlso BorderRadius <= 0 Then
      m_Path = New GraphicsPath()
      ' Corners sit at Width - 1 and Height - 1 so the one-pixel outline stays inside the control;
      ' a 100x20 rectangle at 0,0 gives corners from (0,0) to (99,19).
      m_Path.AddPolygon(New Point() {New Point(DisplayRectangle.X, DisplayRectangle.Y), New Point(DisplayRectangle.X + DisplayRectangle.Width - 1, DisplayRectangle.Y), New Point(DisplayRectangle.X + DisplayRectangle.Width - 1, DisplayRectangle.Y + DisplayRectangle.Height - 1), New Point(DisplayRectangle.X, DisplayRectangle.Y + DisplayRectangle.Height - 1)})
    End If
    ' Runs only when nothing is cached and the radius is positive; right after the polygon branch
    ' the path already exists and this is skipped.
    If m_Path Is Nothing Then m_Path = RoundedRectangle(DisplayRectangle, BorderRadius)
    Using FillBrush As New SolidBrush(BorderBackColor)
      e.Graphics.FillPath(FillBrush, m_Path)
    End Using
    Using BorderPen As New Pen(BorderColor)
      e.Graphics.DrawPath(BorderPen, m_Path)
    End Using
    ' Text is laid out in the display rectangle shrunk by Padding and drawn on BorderBackColor so
    ' it matches the fill under it.
    TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(DisplayRectangle.X + Padding.Left, DisplayRectangle.Y + Padding.Top, DisplayRectangle.Width - Padding.Left - Padding.Right, DisplayRectangle.Height - Padding.Top - Padding.Bottom), ForeColor, BorderBackColor, Flags)
  End Sub

  Public Shared Function RoundedRectangle(Rect As Rectangle, Radius As Integer) As GraphicsPath
    Dim gp As New GraphicsPath
    gp.StartFigure()
    ' Each corner is a quarter arc in a square of side 2*Radius, added clockwise from the top-left
    ' (180 to 270 degrees). With Rect 0,0,100,20 and Radius 4, the top-right arc box spans x
    ' 91..99 and the top line runs from x 4 to x 95.
    gp.AddArc(New Rectangle(Rect.X, Rect.Y, Radius * 2, Radius * 2), 180, 90)
    gp.AddLine(New Point(Rect.X + Radius, Rect.Y), New Point(Rect.X + Rect.Width - 1 - Radius, Rect.Y))
    gp.AddArc(New Rectangle(Rect.X + Rect.Width - 1 - Radius * 2, Rect.Y, Radius * 2, Radius * 2), 270, 90)
    gp.AddLine(New Point(Rect.X + Rect.Width - 1, Rect.Y + Radius), New Point(Rect.X + Rect.Width - 1, Rect.Y + Rect.Height - 1 - Radius))
    gp.AddArc(New Rectangle(Rect.X + Rect.Width - 1 - Radius * 2, Rect.Y + Rect.Height - 1 - Radius * 2, Radius * 2, Radius * 2), 0, 90)
    gp.AddLine(New Point(Rect.X + Rect.Width - 1 - Radius, Rect.Y + Rect.Height - 1), New Point(Rect.X + Radius, Rect.Y + Rect.Height - 1))
    gp.AddArc(New Rectangle(Rect.X, Rect.Y + Rect.Height - 1 - Radius * 2, Radius * 2, Radius * 2), 90, 90)
    gp.CloseFigure()
    Return gp
  End Function

  Protected Overrides Sub OnResize(e As EventArgs)
    ' Clearing the path here makes the next paint rebuild the outline for the new size.
    If m_Path IsNot Nothing Then m_Path.Dispose()
    m_Path = Nothing
    MyBase.OnResize(e)
  End Sub

End Class

End Namespace
