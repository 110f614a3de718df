Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Main calendar control for DataGridView controls.
''' </summary>
Public Class DataGridViewCalendarColumn
    Inherits DataGridViewColumn

    Public Sub New()
        ' Every cell in the column is cloned from this calendar cell template.
        MyBase.New(New DataGridViewCalendarCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(value As DataGridViewCell)
            ' Ensure that the cell used for the template is a CalendarCell.
            If value IsNot Nothing AndAlso
            Not TypeOf value Is DataGridViewCalendarCell Then

                Throw New InvalidCastException("Must be a DataGridViewCalendarCell")
            End If

            MyBase.CellTemplate = value
        End Set
    End Property
End Class
End Namespace
