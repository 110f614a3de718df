Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Screen helpers for the controls.
    ''' </summary>
    Public NotInheritable Class CommonUI
        ''' <summary> A size in pixels at 96 DPI, scaled to the screen's DPI. </summary>
        Public Shared Function ScaleForDPI(ByVal Pixels As Integer) As Integer
            Using G As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return CInt(Pixels * G.DpiX / 96)
            End Using
        End Function
    End Class
End Namespace
