' Draws a boundary as a dark red 4-unit line between its transformed endpoints, then lets the base
' class add the optional length label and endpoint dots over it.
Namespace ACCTivateApp.ACCTivate

Public Class BoundaryCanvasItem
    Inherits LineCanvasItem

    Private Shared Pen As New Pen(Color.FromArgb(184, 0, 0), 4)

    Public Sub New(ByVal Parent As WarehouseLayout)
        MyBase.New(Parent)
    End Sub

    Public Overrides Sub Draw(ByVal Context As GraphicsContext)
        Dim P(1) As PointF
        P(0) = Me.BeginPoint
        P(1) = Me.EndPoint
        Parent.Transform.TransformPoints(P)
        Context.Graphics.DrawLine(Pen, P(0), P(1))

        MyBase.Draw(Context)

    End Sub
End Class

End Namespace
