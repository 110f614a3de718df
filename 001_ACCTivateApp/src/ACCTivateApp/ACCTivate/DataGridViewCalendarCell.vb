' Date cell for a WinForms DataGridView. It formats values as short dates and edits them with
' DataGridViewCalendarEditingControl, seeding the picker from the cell value or, for an empty
' cell, from the new-row default.
Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Main calendar control for DataGridView controls.
''' </summary>
Public Class DataGridViewCalendarCell
    Inherits DataGridViewTextBoxCell
    Public Sub New()
        Me.Style.Format = "d"

    End Sub

    Public Overrides Sub InitializeEditingControl(
        rowIndex As Integer, initialFormattedValue As Object,
        dataGridViewCellStyle As DataGridViewCellStyle)

        MyBase.InitializeEditingControl(
            rowIndex, initialFormattedValue, dataGridViewCellStyle)

        Dim ctl As DataGridViewCalendarEditingControl = DirectCast(Me.DataGridView.EditingControl,
            DataGridViewCalendarEditingControl)

        ' If the cell is Nothing or DBNull and there is no usable default, the picker's current
        ' value is left as it is.
        If Me.Value Is Nothing OrElse IsDBNull(Me.Value) Then
            If Me.DefaultNewRowValue IsNot Nothing AndAlso
            Not IsDBNull(Me.DefaultNewRowValue) Then

                ctl.Value = CDate(Me.DefaultNewRowValue)
            End If
        Else
            ctl.Value = CDate(Me.Value)
        End If


    End Sub

    ''' <summary>
    ''' The grid builds the editing control from this type, which is what makes the DirectCast above
    ''' hold.
    ''' </summary>
    Public Overrides ReadOnly Property EditType() As Type
        Get

            Return GetType(DataGridViewCalendarEditingControl)
        End Get

    End Property

    ''' <summary>
    ''' Date tells the grid to parse and store cell values as dates.
    ''' </summary>
    Public Overrides ReadOnly Property ValueType() As Type
        Get

            Return GetType(Date)
        End Get
    End Property

End Class
End Namespace
