' Holds one hit: the item, the point found, T, and the matched point index, or -1 when a line body
' or label was hit.
Namespace ACCTivateApp.ACCTivate

Public Class HitTestResult
    Public Item As CanvasItem
    Public Point As PointF
    Public T As Single
    Public PointIndex As Integer

    Public Sub New(ByVal Item As CanvasItem, ByVal Point As PointF, ByVal T As Single, ByVal PointIndex As Integer)
        Me.Item = Item
        Me.Point = Point
        Me.T = T
        Me.PointIndex = PointIndex
    End Sub
End Class

End Namespace
