Namespace ACCTivateApp
    ''' <summary>
    ''' Helpers for the user controls that a COM host shows: OLE colours, and Leave/Validating
    ''' raised when the focus leaves the control's children.
    ''' </summary>
    Public NotInheritable Class ActiveXControlHelpers

        Public Shared Function GetColorFromOleColor(ByVal OleColor As Integer) As System.Drawing.Color
            Return System.Drawing.ColorTranslator.FromOle(OleColor)
        End Function

        Public Shared Function GetOleColorFromColor(ByVal Color As System.Drawing.Color) As Integer
            Return System.Drawing.ColorTranslator.ToOle(Color)
        End Function

        ''' <summary> The host does not move the focus into the control: give it to the first child. </summary>
        Public Shared Sub HandleFocus(ByVal Control As System.Windows.Forms.UserControl)
            If Control.ActiveControl Is Nothing AndAlso Control.Focused Then
                Control.SelectNextControl(Control, True, True, True, True)
            End If
        End Sub

        ''' <summary> Hands the LostFocus of the control and all its children to the handler. </summary>
        Public Shared Sub WireUpHandlers(ByVal Control As System.Windows.Forms.Control, ByVal Handler As System.EventHandler)
            If Control Is Nothing Then Return
            AddHandler Control.LostFocus, Handler
            For Each Child As System.Windows.Forms.Control In Control.Controls
                WireUpHandlers(Child, Handler)
            Next
        End Sub
    End Class
End Namespace
