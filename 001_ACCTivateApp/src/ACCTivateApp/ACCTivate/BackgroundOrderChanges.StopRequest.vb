' Exposes the inherited stop request of the order-change queue through its interface, forwarding
' the call and the flag to the base RequestStop and StopRequested members.
Namespace ACCTivateApp.ACCTivate
Partial Public Class BackgroundOrderChanges

    Private Sub IBackgroundOrderChanges_RequestStop() Implements ACCTivateAppInterfaces.IBackgroundOrderChanges.RequestStop
        RequestStop()
    End Sub

    Private ReadOnly Property IBackgroundOrderChanges_StopRequested As Boolean Implements ACCTivateAppInterfaces.IBackgroundOrderChanges.StopRequested
        Get
            Return StopRequested
        End Get
    End Property

End Class
End Namespace
