' Label that can be made to look like a hyperlink. ShowAsLink underlines the font, colors it blue
' and sets a hand cursor. While in link mode, mouse enter and leave switch the text color between
' red and blue.
Namespace ACCTivateApp.ACCTivate
  Public Class LinkLabel
    Inherits System.Windows.Forms.Label

    Private _IsLink As Boolean = False
    Public Property ShowAsLink() As Boolean
      Get
        Return _IsLink
      End Get
      Set(value As Boolean)
        _IsLink = value
        If _IsLink Then
          ' The new Font copies the current one with exactly this style, so any other style such
          ' as bold is dropped; the same holds for Regular below.
          Font = New System.Drawing.Font(Font, FontStyle.Underline)
          ForeColor = AcctivateColors.AcctivateBlue()
          Cursor = Cursors.Hand
        Else
          Font = New System.Drawing.Font(Font, FontStyle.Regular)
          ForeColor = System.Drawing.SystemColors.WindowText
          Cursor = Cursors.Default
        End If
      End Set

    End Property

    Protected Overrides Sub OnMouseEnter(e As System.EventArgs)
      MyBase.OnMouseEnter(e)

      If _IsLink Then
        ForeColor = Color.Red
      End If
    End Sub

    Protected Overrides Sub OnMouseLeave(e As System.EventArgs)
      MyBase.OnMouseLeave(e)

      If _IsLink Then
        ForeColor = AcctivateColors.AcctivateBlue()
      End If

    End Sub

  End Class
End Namespace
