' Base for items drawn on a WarehouseLayout. Subclasses expose their handle points through the
' default Point property and PointCount, and Draw, GetBounds and HitTest all walk those points. A
' subclass that overrides only those two members therefore gets dots, bounds and point hit
' testing. With the defaults there are no points, so bounds are empty and nothing is hit.
Namespace ACCTivateApp.ACCTivate

Public MustInherit Class CanvasItem
    Implements ICanvasItem

    Protected Parent As WarehouseLayout

    Public Sub New(ByVal Parent As WarehouseLayout)
        Me.Parent = Parent
    End Sub

    Public Overridable Sub Draw(ByVal Context As GraphicsContext) Implements ICanvasItem.Draw
        For i = 0 To PointCount - 1
            Dim StartPoint As PointF = [Point](i)
            StartPoint = Parent.Transform.TransformPoint(StartPoint)
            ' Each point becomes a black 4 by 4 dot centred on its drawing-unit position.
            Dim EllipseRect As New RectangleF(StartPoint.X - 2, StartPoint.Y - 2, 4, 4)
            Context.Graphics.FillEllipse(PointBrush, EllipseRect)
        Next
    End Sub

    Protected Shared PointBrush As New SolidBrush(Color.Black)

    Default Public Overridable Property [Point](ByVal Index As Integer) As PointF
        Get
            Return PointF.Empty
        End Get
        Set(ByVal Value As PointF)
        End Set
    End Property

    Public Overridable ReadOnly Property PointCount() As Integer Implements ICanvasItem.PointCount
        Get
            Return 0
        End Get
    End Property

    Public Overridable Function GetBounds() As RectangleF Implements ICanvasItem.GetBounds
        If PointCount = 0 Then Return RectangleF.Empty
        ' Starts from a zero-size rectangle at the first point and unions each further point in,
        ' giving the design-unit box around all points; a single point yields a zero-size box.
        Dim r As New RectangleF([Point](0), SizeF.Empty)
        For i = 1 To PointCount - 1
            r = r.Union(New RectangleF([Point](i), SizeF.Empty))
        Next
        Return r
    End Function

    Public Overridable Function GetInvalidationBounds() As RectangleF Implements ICanvasItem.GetInvalidationBounds
        Return GetBounds()
    End Function

    Public Overridable Function HitTest(ByVal ReferencePoint As PointF, ByVal RadiusInDesignUnits As Single, ByRef Distance As Single, ByRef Result As HitTestResult) As Boolean Implements ICanvasItem.HitTest
        Dim Hit As Boolean = False

        For i = 0 To PointCount - 1
            Dim d = ReferencePoint.DistanceTo([Point](i))
            ' Distance is shared by reference across successive calls: a negative value means
            ' nothing has been hit yet. Only a point within the radius and closer than the current
            ' best replaces Result, so the caller ends with the nearest point overall.
            If d <= RadiusInDesignUnits AndAlso (Distance < 0 OrElse d < Distance) Then
                Distance = d
                ' T is reported as 1 for a line's second point and 0 otherwise.
                Result = New HitTestResult(Me, [Point](i), CSng(If(TypeOf Me Is LineCanvasItem AndAlso i = 1, 1.0, 0.0)), i)
                Hit = True
            End If
        Next

        Return Hit
    End Function

End Class

End Namespace
