' A dialog that edits a distance, a unit and a snap size as text, and reports through Result
' whether the user confirmed with numeric values.
Namespace ACCTivateApp.ACCTivate
Public Class ScaleEditWindow

    Private m_Result As Boolean

    Public Property Distance As Single
        Get
            ' CSng throws on text that is not a number or is out of Single range, which
            ' OKButton_Click uses to validate.
            Return CSng(DistanceText.Text)
        End Get
        Set(value As Single)
            DistanceText.Text = CStr(value)
        End Set
    End Property

    Public Property Unit As String
        Get
            Return UnitText.Text
        End Get
        Set(value As String)
            UnitText.Text = value
        End Set
    End Property

    Public Property SnapSize As Single
        Get
            Return CSng(SnapText.Text)
        End Get
        Set(value As Single)
            SnapText.Text = CStr(value)
        End Set
    End Property

    Public ReadOnly Property Result As Boolean
        Get
            Return m_Result
        End Get
    End Property

    ''' <summary>
    ''' Reading both properties checks both texts; on a failed conversion the window stays open and
    ''' Result keeps its prior value.
    ''' </summary>
    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Try
            Dim checkDistance As Single = Distance
            Dim checkSnap As Single = SnapSize
        Catch ex As InvalidCastException
            Return
        Catch ex As OverflowException
            Return
        End Try
        m_Result = True
        Close()
    End Sub

    Private Sub CancelButtonObj_Click(sender As Object, e As EventArgs) Handles CancelButtonObj.Click
        m_Result = False
        Close()
    End Sub

End Class
End Namespace
