' Owner-drawn tab control that paints its own flat tabs and page area, and can hide and re-show
' pages while keeping their original order. TabCollectionFinished must be called once the pages
' are added: it snapshots them as visible, and before that SetPageVisibility does nothing. Hidden
' pages leave TabPages but stay in the snapshot, so a re-shown page goes back after the visible
' pages that originally preceded it. Painting goes to an off-screen bitmap that is copied to the
' screen in one step.
Namespace ACCTivateApp.ACCTivate
Public Class TabControlAcct
  Inherits System.Windows.Forms.TabControl

  ''' <summary> list of all tabs added to this control, regardless of visibility </summary>
  Private m_TabPages As List(Of TabPage)
  ''' <summary>
  ''' Holds each snapshotted page and whether it is currently in TabPages; it is created together
  ''' with m_TabPages.
  ''' </summary>
  Private m_TabPagesVisibility As Dictionary(Of TabPage, Boolean)

  Public Sub New()
    MyBase.New()

    ' Skips creating the handle when the control is hosted in the designer.
    If Common.IsDesignerHosted(Me).IsFalse Then
      Using New EnableThemingInScope(True)
        Me.CreateControl()
      End Using
    End If

    ' Owner drawing together with the UserPaint style below sends all tab drawing through OnPaint.
    DrawMode = Windows.Forms.TabDrawMode.OwnerDrawFixed

    SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw Or
        System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or
        System.Windows.Forms.ControlStyles.UserPaint Or
        System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer, True)
    DoubleBuffered = True

    Alignment = TabAlignment.Top
    SizeMode = TabSizeMode.FillToRight
  End Sub

#Region " PageVisibility "

  Public Sub TabCollectionFinished()

    ' Only the first call takes the snapshot; pages added later are not tracked.
    If m_TabPages Is Nothing Then
      m_TabPages = New List(Of TabPage)
      m_TabPagesVisibility = New Dictionary(Of TabPage, Boolean)
      Dim tp As TabPage
      For Each tp In TabPages
        m_TabPages.Add(tp)
        m_TabPagesVisibility.Add(tp, True)
      Next
    End If
  End Sub

  Public Sub SetPageVisibility(Page As TabPage, Visible As Boolean)
    If m_TabPages Is Nothing Then
      Exit Sub
    End If
    ' Page must be in the snapshot, because an untracked page makes this lookup throw
    ' KeyNotFoundException; asking for the state a page already has changes nothing.
    If m_TabPagesVisibility(Page) <> Visible Then
      If Visible Then
        ' We're to make the page visible.
        ' find out where we put it, based on the original page order
        Dim insertAt As Integer = 0
        Dim tp As TabPage
        ' Example: the snapshot is A, B, C, D, with B and C hidden. Showing C counts visible A
        ' (insertAt 1), skips hidden B, then inserts C at index 1, giving A, C, D.
        For i As Integer = 0 To m_TabPages.Count - 1
          tp = m_TabPages(i)
          If Page Is tp Then
            TabPages.Insert(insertAt, Page)
            Exit For
          ElseIf m_TabPagesVisibility(tp) Then
            insertAt += 1
          End If
        Next
      Else
        TabPages.Remove(Page)
      End If

      m_TabPagesVisibility(Page) = Visible
    End If
  End Sub

  Public Function IsPageVisible(Page As TabPage) As Boolean
    ' Before the snapshot exists, every page counts as visible; after it, a page that is not in
    ' the snapshot returns the default False.
    If m_TabPagesVisibility Is Nothing Then
      Return True
    End If
    If m_TabPagesVisibility.ContainsKey(Page) Then
      Return m_TabPagesVisibility(Page)
    End If
  End Function

#End Region

  ''' <summary>
  ''' Offsets each edge instead of setting it: X and Y move the origin, and Width and Height are
  ''' added to the size.
  ''' </summary>
  Private Function ResizeRect(ByVal InRect As Rectangle,
                              ByVal X As Integer,
                              ByVal Y As Integer,
                              ByVal Width As Integer,
                              ByVal Height As Integer) As Rectangle

    ResizeRect.X = InRect.X + X
    ResizeRect.Y = InRect.Y + Y
    ResizeRect.Width = InRect.Width + Width
    ResizeRect.Height = InRect.Height + Height
  End Function

  Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
    ' Everything is drawn on this bitmap first and copied to the screen once at the end, where all
    ' the GDI objects are disposed.
    Dim bufferImage As Bitmap = New Bitmap(Width, Height)
    Dim g As Graphics = Graphics.FromImage(bufferImage)

    Dim ButtonFaceBrush As Brush = New SolidBrush(AcctivateColors.Control)
    Dim fillRect As New Rectangle(0, 0, Width, Height)
    g.FillRectangle(ButtonFaceBrush, fillRect)

    Dim SelectedBackColor = SystemColors.Window
    Dim WindowPen As New Pen(SelectedBackColor)

    Dim WindowBrush As Brush = New SolidBrush(SelectedBackColor)
    ' size the entire lowerRect region
    fillRect = ResizeRect(fillRect, 0, ItemSize.Height, -2, -ItemSize.Height - 1)
    ' With ItemSize.Height 20 on a 200×150 control, the page area becomes (0,20,198,129). This
    ' keeps DrawRectangle's extra right and bottom pixel inside the control.
    g.FillRectangle(WindowBrush, fillRect)

    Dim BorderColor = AcctivateColors.TextBoxBorder
    Dim BorderPen As New Pen(BorderColor)
    g.DrawRectangle(BorderPen, fillRect)

    Dim normalFont = Me.Font
    Dim boldFont As New Font(normalFont.FontFamily, normalFont.Size, FontStyle.Bold)

    For i As Integer = 0 To TabCount - 1
      Dim itemIsSelected As Boolean = SelectedIndex = i
      ' An image is drawn only when an ImageList is set and the page's ImageIndex points at an
      ' existing, non-null image.
      Dim itemHasImage As Boolean = ImageList IsNot Nothing AndAlso TabPages(i).ImageIndex >= 0 AndAlso TabPages(i).ImageIndex < ImageList.Images.Count AndAlso ImageList.Images(TabPages(i).ImageIndex) IsNot Nothing

      Dim ItemRect As Rectangle = GetTabRect(i)
      If itemIsSelected Then
        ' box the entire item rect
        ItemRect = ResizeRect(ItemRect, -2, -1, 2, -1)
        g.FillRectangle(WindowBrush, ItemRect)
        g.DrawRectangle(BorderPen, ItemRect)
        g.DrawLine(WindowPen, ItemRect.X + 1, ItemRect.Bottom, ItemRect.Right - 1, ItemRect.Bottom)
      Else
        ' Unselected tabs are inset so they look smaller and sit behind the selected one.
        ItemRect = ResizeRect(ItemRect, 1, 1, -1, -3)
        g.FillRectangle(ButtonFaceBrush, ItemRect)
        g.DrawRectangle(BorderPen, ItemRect)
      End If

      If itemHasImage Then
        Try
          ' The image sits 8 pixels in and 6 down from the tab's corner; a drawing failure is only
          ' logged, so the tab still gets its text.
          g.DrawImage(ImageList.Images(TabPages(i).ImageIndex), New Point(ItemRect.Location.X + 8, ItemRect.Location.Y + 6))
        Catch ex As Exception
          DebugPrint("could not draw image.")
        End Try
      End If
      ' When an image is drawn, spaces go before the text so the centered label shifts right,
      ' clear of the image.
      Dim itemText As String = "{0}{1}".FormatWith(If(itemHasImage, "      ", ""), TabPages(i).Text)
      Dim sf As StringFormat = New StringFormat()
      sf.LineAlignment = StringAlignment.Center
      sf.Alignment = StringAlignment.Center
      ' Selected tab text is bold, and all tab text is dim gray, centered in the adjusted tab
      ' rectangle.
      g.DrawString(itemText, If(itemIsSelected, boldFont, normalFont), Brushes.DimGray, ItemRect, sf)
      sf.Dispose()
    Next

    e.Graphics.DrawImage(bufferImage, 0, 0)
    boldFont.Dispose()
    BorderPen.Dispose()
    WindowBrush.Dispose()
    WindowPen.Dispose()
    ButtonFaceBrush.Dispose()
    g.Dispose()
    bufferImage.Dispose()

  End Sub
End Class
End Namespace
