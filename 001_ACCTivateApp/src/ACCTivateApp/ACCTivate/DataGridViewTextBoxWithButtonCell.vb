' Text cell for a WinForms DataGridView that paints its value beside a square "..." button and
' reports button clicks to its DataGridViewTextBoxWithButtonColumn. Paint trims the cell bounds by
' the borders with CellRectangle, then splits what is left with TextRectangle and ButtonRectangle.
' OnMouseUp applies ButtonRectangle to a cell-sized rectangle to decide whether a release landed
' on the button. If it did, the column's ButtonClick event is raised with the row index. Editing
' uses DataGridViewTextBoxWithButtonEditingControl, seeded with the raw cell value.
Imports System.Windows.Forms.VisualStyles

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Main cell handler for a textbox with a button to lookup a value from another source.
''' </summary>
Public Class DataGridViewTextBoxWithButtonCell
    Inherits DataGridViewTextBoxCell
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The button is a square as tall as the cell, so the text gets the width minus the height plus
    ''' one pixel. For a 100 by 20 area that is a width of 81, which overlaps the button by one
    ''' pixel column.
    ''' </summary>
    Private Function TextRectangle(ByVal CellRect As Rectangle) As Rectangle
        ' Calculate the rectangle in which we draw the text part of our cell.
        Return New Rectangle(CellRect.X, CellRect.Y, CellRect.Width - CellRect.Height + 1, CellRect.Height)
    End Function

    ''' <summary>
    ''' X works out to CellRect.X + Width - Height. For a 100 by 20 area at 0,0 the button spans x
    ''' 80 to 99.
    ''' </summary>
    Private Function ButtonRectangle(ByVal CellRect As Rectangle) As Rectangle
        ' Calculate the rectangle in which we draw the button part of our cell.
        Return New Rectangle(CellRect.X + CellRect.Width - 1 - CellRect.Height + 1, CellRect.Y, CellRect.Height, CellRect.Height)
    End Function

    Private Function CellRectangle(ByVal CellBounds As Rectangle, ByVal AdvancedBorderStyle As DataGridViewAdvancedBorderStyle) As Rectangle
        Dim Rect As Rectangle = CellBounds
        ' BorderWidths puts the left and top border widths in X and Y, and the right and bottom
        ' widths in Width and Height.
        Dim BorderWidths As Rectangle = Me.BorderWidths(AdvancedBorderStyle)

        ' Make some space for borders.
        Rect.X += BorderWidths.X
        Rect.Y += BorderWidths.Y
        Rect.Width -= BorderWidths.Width
        Rect.Height -= BorderWidths.Height

        Return Rect
    End Function

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        ' Comparing with Nothing tests the masked flag against zero, so selected cells use the
        ' selection colours.
        Dim CellForeColor As Color = If((cellState And DataGridViewElementStates.Selected) <> Nothing, cellStyle.SelectionForeColor, cellStyle.ForeColor)
        If (paintParts And DataGridViewPaintParts.Background) <> Nothing Then
            ' Draw the background of the cell.
            Using BackColorBrush As New SolidBrush(If((cellState And DataGridViewElementStates.Selected) <> Nothing, cellStyle.SelectionBackColor, cellStyle.BackColor))
                graphics.FillRectangle(BackColorBrush, cellBounds)
            End Using
        End If

        If (paintParts And DataGridViewPaintParts.Border) <> Nothing Then
            ' Draw the cell borders.
            PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
        End If


        ' Text and button are drawn on every call. Only the background and the border depend on
        ' paintParts.
        Dim cellRectangleBounds As Rectangle = CellRectangle(cellBounds, advancedBorderStyle)
        ' Appending "" turns a Nothing value into empty text. Text that does not fit is cut with
        ' an ellipsis.
        TextRenderer.DrawText(graphics, value & "", cellStyle.Font, TextRectangle(cellRectangleBounds), CellForeColor, TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter)

        ' The button area is filled with the control colour before the button face is drawn over
        ' it.
        graphics.FillRectangle(SystemBrushes.Control, ButtonRectangle(cellRectangleBounds))
        ButtonRenderer.DrawButton(graphics, ButtonRectangle(cellRectangleBounds), PushButtonState.Normal)
        ' The "..." caption uses the normal fore colour even when the cell is selected.
        TextRenderer.DrawText(graphics, "...", cellStyle.Font, ButtonRectangle(cellRectangleBounds), cellStyle.ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub


    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim ctl As DataGridViewTextBoxWithButtonEditingControl = CType(DataGridView.EditingControl, DataGridViewTextBoxWithButtonEditingControl)

        ' The stored cell Value is passed rather than initialFormattedValue, so the editor starts
        ' from the unformatted data.
        ctl.EditingControlFormattedValue = DataGridView.Rows(rowIndex).Cells(ColumnIndex).Value
    End Sub

    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            Return GetType(DataGridViewTextBoxWithButtonEditingControl)
        End Get
    End Property

    Protected Overrides Sub OnMouseUp(ByVal e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseUp(e)
        'Handles the MouseUp event of the ellipse button cell that will then throw the event at the column to show the form to the user.
        Dim cellSize As Size = GetSize(e.RowIndex)
        Dim rect As New Rectangle(0, 0, cellSize.Width, cellSize.Height)
        If Not ButtonRectangle(rect).Contains(e.Location) Then Exit Sub

        Dim Column As DataGridViewColumn = DataGridView.Columns(e.ColumnIndex)
        ' Only a DataGridViewTextBoxWithButtonColumn can raise ButtonClick. In any other column
        ' the click is ignored.
        If TypeOf Column Is DataGridViewTextBoxWithButtonColumn Then CType(Column, DataGridViewTextBoxWithButtonColumn).RaiseButtonClickEvent(e.RowIndex)
    End Sub

End Class
End Namespace
