Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls
    ''' <summary>
    ''' The job of the order on the order screen (its JobNumber); empty when the order has none.
    ''' </summary>
    Public Class JobStack
        Inherits StackPanel

        Public Sub New()
            Dim Job As New TextBlock
            Job.SetBinding(TextBlock.TextProperty, New Binding("Order[JobNumber]") With {.StringFormat = "Job {0}"})
            Children.Add(Job)
        End Sub
    End Class
End Namespace
