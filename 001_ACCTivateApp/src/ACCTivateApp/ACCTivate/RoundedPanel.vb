' Paints a ContainerControl as a filled, bordered box whose corners are rounded by BorderRadius,
' with the rounded outline cached in m_Path. A radius of exactly zero takes a plain-rectangle
' branch that uses no path. Any other radius uses the cached path, which BorderRadius and OnResize
' dispose and clear so the next OnPaint rebuilds it at the current size. The shared
' RoundedRectangle also outlines the nodes of the track/trace graph.
Imports System.Drawing.Drawing2D

Namespace ACCTivateApp.ACCTivate
Public Class RoundedPanel
  Inherits ContainerControl

  Protected m_BorderColor As Color = SystemColors.WindowText
  Protected m_BorderBackColor As Color = SystemColors.Window
  Protected m_BorderRadius As Integer = 4
  Protected m_Path As GraphicsPath

  Public Property BorderColor As Color
    Get
      Return m_BorderColor
    End Get
    Set(value As Color)
      m_BorderColor = value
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
      If m_Path IsNot Nothing Then m_Path.Dispose()
      m_Path = Nothing
      MyBase.Refresh()
    End Set
  End Property

  Protected Overrides Sub OnPaint(e As PaintEventArgs)
    ' In this branch the fill is inset one pixel per side and the border is drawn at Width - 1 by
    ' Height - 1. A 50x30 panel fills a 48x28 area starting at 1,1 and outlines a 49x29 rectangle
    ' from 0,0.
    If m_BorderRadius = 0 Then
      Using b As New SolidBrush(BorderBackColor), p As New Pen(BorderColor)
        e.Graphics.FillRectangle(b, Rectangle.Inflate(DisplayRectangle, -1, -1))
        e.Graphics.DrawRectangle(p, New Rectangle(DisplayRectangle.X, DisplayRectangle.Y, DisplayRectangle.Width - 1, DisplayRectangle.Height - 1))
      End Using
    Else
      ' BackColor first covers the corners that fall outside the rounded path.
      Using bg As New SolidBrush(MyBase.BackColor)
        e.Graphics.FillRectangle(bg, DisplayRectangle)
      End Using
      e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
      ' The path is built only when missing and kept until a resize or a radius change clears it.
      If m_Path Is Nothing Then m_Path = RoundedRectangle(DisplayRectangle, BorderRadius)
      Using b As New SolidBrush(BorderBackColor), p As New Pen(BorderColor)
        e.Graphics.FillPath(b, m_Path)
        e.Graphics.DrawPath(p, m_Path)
      End Using
    End If
  End Sub

  Public Shared Function RoundedRectangle(Rect As Rectangle, Radius As Integer) As GraphicsPath
    Dim gp As New GraphicsPath
    gp.StartFigure()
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
    If m_Path IsNot Nothing Then m_Path.Dispose()
    m_Path = Nothing
    MyBase.OnResize(e)
  End Sub

End Class

End Namespace
