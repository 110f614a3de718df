' A DateTimePicker adapted to act as the DataGridView editing control for calendar cells, where
' the unchecked state stands for an empty date. The grid supplies the parent view and row index,
' and reads and writes the value as text through EditingControlFormattedValue. It learns about
' edits through m_Dirty and NotifyCurrentCellDirty, both set on value changes and on key presses.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Main calendar control for DataGridView controls.
''' </summary>
Public Class DataGridViewCalendarEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' Set by the grid through EditingControlDataGridView. OnValueChanged and OnKeyPress call into
    ''' it, so it must be set before the value changes.
    ''' </summary>
    Private m_Parent As DataGridView
    Private m_Dirty As Boolean
    Private m_RowIndex As Integer

    Public Sub New()
        Me.Format = DateTimePickerFormat.[Short]
    End Sub

    Public Sub ApplyCellStyleToEditingControl(
        dataGridViewCellStyle As DataGridViewCellStyle) _
    Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl

        Me.Font = dataGridViewCellStyle.Font
        Me.CalendarForeColor = dataGridViewCellStyle.ForeColor
        ' Only the font and the drop-down calendar colours are taken from the cell style.
        Me.CalendarMonthBackground = dataGridViewCellStyle.BackColor

    End Sub

    Public Property EditingControlDataGridView() As DataGridView _
   Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return m_Parent
        End Get
        Set(value As DataGridView)
            m_Parent = value
        End Set
    End Property

    Public Property EditingControlFormattedValue() As Object _
        Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' Returned as a short date string, or as blank text when the picker is unchecked.
            If Not Me.Checked Then
                Return ""
            End If
            ' "d" is the culture's short date pattern, the same format the calendar cell uses.
            Return Me.Value.ToString("d")
        End Get
        Set(value As Object)
            Try
                ' Nothing, DBNull, and blank or whitespace text all mean no date. The picker then
                ' shows today but is unchecked, so the getter returns "".
                If value Is Nothing OrElse IsDBNull(value) OrElse (TypeOf value Is String AndAlso Trim(CStr(value)) = "") Then
                    Me.Value = Today
                    Me.Checked = False
                Else
                    Me.Value = CDate(value)
                    Me.Checked = True
                End If
            Catch ex As Exception
                ' Text that CDate cannot convert, such as "abc", is treated like an empty value
                ' instead of raising an error.
                Me.Value = Today
                Me.Checked = False
            End Try

        End Set
    End Property

    Public Property EditingControlRowIndex() As Integer _
   Implements IDataGridViewEditingControl.EditingControlRowIndex

        Get
            Return m_RowIndex
        End Get
        Set(value As Integer)
            m_RowIndex = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean _
   Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return m_Dirty
        End Get
        Set(value As Boolean)
            m_Dirty = value
        End Set
    End Property

    Public Function EditingControlWantsInputKey(
        keyData As Keys, dataGridViewWantsInputKey As Boolean) _
    As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey


        ' Masking with KeyCode removes the modifier bits, so Shift+Left is also kept by the
        ' picker.
        Select Case keyData And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down, Keys.Home, Keys.[End], Keys.PageDown, Keys.PageUp
                ' Let the DateTimePicker handle the keys listed.
                Return True
            Case Else
                ' Any other key goes to the picker only when the grid does not claim it, so the
                ' grid's own keys take precedence.
                Return Not dataGridViewWantsInputKey
        End Select

    End Function

    Public ReadOnly Property EditingPanelCursor() As Cursor _
    Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    Public Function GetEditingControlFormattedValue(
        context As DataGridViewDataErrorContexts) _
    As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue

        ' The grid gets the same text whatever error context it passes.
        Return EditingControlFormattedValue
    End Function

    Public Sub PrepareEditingControlForEdit(
    selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit

        ' No preparation needs to be done.
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() _
    As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' False keeps the control where the grid placed it when the date changes.
            Return False
        End Get
    End Property

    Protected Overrides Sub OnValueChanged(eventargs As EventArgs)

        ' Notify the DataGridView that the contents of the cell 
        ' have changed.
        m_Dirty = True
        ' Without a check box to tick, a date that is picked counts as set.
        If Not Me.ShowCheckBox Then Me.Checked = True
        ' Marks the current cell dirty so the grid commits the new date when editing ends.
        EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)

    End Sub

    Protected Overrides Sub OnKeyPress(
        e As System.Windows.Forms.KeyPressEventArgs)

        ' A typed character counts as an edit even before the date itself changes.
        m_Dirty = True
        EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnKeyPress(e)

    End Sub

End Class
End Namespace
