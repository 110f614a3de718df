' Data grid with fixed 20-pixel headers and rows and control-colored headers, created inside a
' theming scope. Its custom border is drawn only while the border style is FixedSingle. Once the
' native handle exists, SetWindowTheme is called on it and the skin framework is applied if one is
' present.
Namespace ACCTivateApp.ACCTivate
  Public Class DataGridViewAcct
    Inherits System.Windows.Forms.DataGridView

    Public Sub New()
      MyBase.New()
      Using New EnableThemingInScope(True)
        Me.CreateControl()
        ' Header visual styles must be off for the header back colors set below to take effect.
        EnableHeadersVisualStyles = False
        BackColor = System.Drawing.SystemColors.Window
        BorderStyle = BorderStyle.None
        ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
        ColumnHeadersHeight = 20
        ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
        ColumnHeadersDefaultCellStyle.BackColor = AcctivateColors.Control
        RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        RowHeadersWidth = 20
        ' Row headers stay at 20 pixels, while users can still resize the column header height.
        RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        RowHeadersDefaultCellStyle.BackColor = AcctivateColors.Control
        RowTemplate.Height = 20

      End Using
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
      MyBase.WndProc(m)
      ' With the default BorderStyle of None set above, this border is drawn only after a caller
      ' switches the grid to FixedSingle.
      If BorderStyle = BorderStyle.FixedSingle Then
        Control_DrawBorder(Me, m)
      End If
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
      MyBase.OnHandleCreated(e)
      SetWindowTheme(Handle, "", "")
      If CommandBarUtilities.HasSkinFramework() Then
        CommandBarUtilities.SkinFramework.ApplyWindow(Handle.ToInt32)
      End If
    End Sub

  End Class
End Namespace
