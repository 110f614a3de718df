' Exposes ImageManager_V10 through a read-only ImageManager property, so callers can read it but
' not replace it.
Namespace ACCTivateApp.ACCTivate
Partial Public Class CommonForm

    <CLSCompliant(False)> _
    Public ReadOnly Property ImageManager As AxXtremeCommandBars.AxImageManager
        Get
            Return ImageManager_V10
        End Get
    End Property

End Class
End Namespace
