Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Main cell handler for a textbox with a button to lookup a value from another source.
''' </summary>
Public Class DataGridViewTextBoxWithButtonColumn
    Inherits DataGridViewColumn


    ''' <summary>
    ''' Raised by this column's cells when their button area is clicked. RowIndex identifies the
    ''' row.
    ''' </summary>
    Public Event ButtonClick(ByVal RowIndex As Integer)

    Public Sub New()
        MyBase.New(New DataGridViewTextBoxWithButtonCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(value As DataGridViewCell)
            ' Ensure that the cell used for the template is a DataGridViewTextBoxWithButtonCell.
            If value IsNot Nothing AndAlso Not TypeOf value Is DataGridViewTextBoxWithButtonCell Then
                Throw New InvalidCastException("Must be a DataGridViewTextBoxWithButtonCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Friend, so only code in this assembly, such as the cells, can raise ButtonClick.
    ''' </summary>
    Friend Sub RaiseButtonClickEvent(ByVal RowIndex As Integer)
        RaiseEvent ButtonClick(RowIndex)
    End Sub
End Class
End Namespace
