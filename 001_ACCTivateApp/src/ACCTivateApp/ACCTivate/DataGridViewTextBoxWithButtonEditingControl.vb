' A grid cell editor that pairs a borderless text box with a square button on its right, so a
' value can be typed or an action started by clicking the button or pressing F4. The grid drives
' it through the editing-control interface: it assigns the grid and row, applies the cell style
' and formatted value, then reads the text back. Typing marks the control dirty and tells the grid
' the current cell changed. Both the button and F4 go to the current cell's column, which raises
' its own button event only when it is the text-box-with-button column type.
Namespace ACCTivateApp.ACCTivate

    Public Class DataGridViewTextBoxWithButtonEditingControl
        Inherits Control
        Implements IDataGridViewEditingControl
        Private m_DataGridView As DataGridView
        ''' <summary>
        ''' Set to True by every text change; the grid reads and resets it through
        ''' EditingControlValueChanged.
        ''' </summary>
        Private m_Dirty As Boolean
        ''' <summary>
        ''' Stored for the grid only; the button action reads the row from the grid's current cell
        ''' instead.
        ''' </summary>
        Private m_RowIndex As Integer

        Private WithEvents m_Text As TextBox
        Private WithEvents m_Button As Button

        Public Sub New()
            m_Text = New TextBox()
            m_Text.BorderStyle = BorderStyle.None
            m_Button = New Button()
            ' The button is skipped by Tab, so focus stays on the text box.
            m_Button.TabStop = False
            ' Left empty because the Paint handler draws the ellipsis itself.
            m_Button.Text = ""
            m_Button.BackColor = SystemColors.Control
            Me.Controls.Add(m_Text)
            Me.Controls.Add(m_Button)
        End Sub

        ''' <summary>
        ''' Only font and back colour are copied from the cell style; fore colour and alignment are
        ''' not applied.
        ''' </summary>
        Public Sub ApplyCellStyleToEditingControl(dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            m_Text.Font = dataGridViewCellStyle.Font
            m_Text.BackColor = dataGridViewCellStyle.BackColor
        End Sub
        Public ReadOnly Property TextBox() As TextBox
            Get
                Return m_Text
            End Get
        End Property
        Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
            Get
                Return m_DataGridView
            End Get
            Set(value As DataGridView)
                m_DataGridView = value
            End Set
        End Property
        Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
            Get
                Return m_Text.Text
            End Get
            Set(value As Object)
                m_Text.Text = CStr2(value)
            End Set
        End Property
        Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
            Get
                Return m_RowIndex
            End Get
            Set(value As Integer)
                m_RowIndex = value
            End Set
        End Property

        Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
            Get
                Return m_Dirty
            End Get
            Set(value As Boolean)
                m_Dirty = value
            End Set
        End Property
        Public Function EditingControlWantsInputKey(keyData As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            ' Masking with KeyCode drops Shift, Ctrl and Alt, so Shift+Tab also goes back to the
            ' grid; every other key, arrows included, stays with the editor while editing.
            Select Case keyData And Keys.KeyCode
                Case Keys.Tab, Keys.Escape
                    Return False
                Case Else
                    Return True
            End Select
        End Function
        Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
            Get
                Return m_Text.Cursor
            End Get
        End Property
        Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
            Return m_Text.Text
        End Function
        Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            If m_Text.CanFocus Then
                m_Text.Focus()
            End If
            If selectAll Then
                m_Text.SelectAll()
            End If
        End Sub
        Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
            Get
                Return False
            End Get
        End Property
        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            ' Worked example for a 100x22 control with a 16-pixel-high text box: y = (22-16+1)\2 =
            ' 3, text width = 100-22-6 = 72, button at x = 78 with size 22x22, giving a square
            ' button.
            m_Text.Location = New Drawing.Point(3, (Me.Height - m_Text.Height + 1) \ 2)
            m_Text.Size = New Size(Me.Width - Me.Height - 6, m_Text.Height)
            m_Button.Location = New Drawing.Point(Me.Width - Me.Height, 0)
            m_Button.Size = New Size(Me.Height, Me.Height)
        End Sub

        Private Sub m_Text_KeyDown(sender As Object, e As KeyEventArgs) Handles m_Text.KeyDown
            ' F4 starts the same action as clicking the button.
            If (e.KeyCode And Keys.KeyCode) = Keys.F4 Then
                RaiseButtonClickEvent()
            End If
        End Sub

        ' Notify grid that the control is dirty and its value has changed
        Private Sub m_Text_TextChanged(sender As Object, e As EventArgs) Handles m_Text.TextChanged
            m_Dirty = True
            ' Requires the grid to be assigned before any text change, including one caused by
            ' setting EditingControlFormattedValue.
            EditingControlDataGridView.NotifyCurrentCellDirty(True)
        End Sub

        ' Handle cases where user clicks button or presses F4
        Private Sub RaiseButtonClickEvent()
            ' Uses the grid's current cell, not m_RowIndex, to find both the column and the row.
            Dim col As DataGridViewColumn = EditingControlDataGridView.CurrentCell.OwningColumn
            ' For any other column type the click or F4 does nothing.
            If TypeOf col Is DataGridViewTextBoxWithButtonColumn Then
                DirectCast(col, DataGridViewTextBoxWithButtonColumn).RaiseButtonClickEvent(EditingControlDataGridView.CurrentCell.RowIndex)
            End If
        End Sub
        Private Sub m_Button_Click(sender As Object, e As EventArgs) Handles m_Button.Click
            RaiseButtonClickEvent()
        End Sub

        ' Draw the "..." text centered in the button
        Private Sub m_Button_Paint(sender As Object, e As PaintEventArgs) Handles m_Button.Paint
            ' Draws on top of the button's own rendering, centred in its display rectangle in the
            ' button's font and fore colour.
            TextRenderer.DrawText(e.Graphics, "...", m_Button.Font, m_Button.DisplayRectangle, m_Button.ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub

    End Class

End Namespace
