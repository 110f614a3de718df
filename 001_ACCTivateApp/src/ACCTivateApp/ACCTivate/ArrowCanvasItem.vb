' Draws warehouse path arrows as green lines with triangular heads. An arrow has a head at its
' end, and also one at its start when TwoWay is set. Endpoints go through the parent layout's
' Transform before anything is measured, so head size and the too-short cutoff are in drawing
' units. DrawArrow is shared, so other code can draw the same shape with its own brush, pen and
' points. Draw passes this item's fields to DrawArrow and then lets the base class paint the
' length label and endpoint dots on top.
Namespace ACCTivateApp.ACCTivate

Public Class ArrowCanvasItem
    Inherits LineCanvasItem

    Private Shared Pen As New Pen(Brushes.LimeGreen, 2)
    Private Shared HeadBrush As New SolidBrush(Color.LimeGreen)

    Private Shared Function SqrF(ByVal X As Single) As Single
        Return X * X
    End Function

    Private ReadOnly Property LengthSqrF(ByVal Context As GraphicsContext) As Single
        Get
            Dim P(1) As PointF
            P(0) = BeginPoint
            P(1) = EndPoint
            Parent.Transform.TransformPoints(P)
            Return SqrF(P(1).X - P(0).X) + SqrF(P(1).Y - P(0).Y)
        End Get
    End Property

    Private ReadOnly Property Angle() As Double
        Get
            Return Math.Atan2(EndPoint.Y - BeginPoint.Y, _
                              EndPoint.X - BeginPoint.X)
        End Get
    End Property

    Public TwoWay As Boolean

    Public Sub New(ByVal Parent As WarehouseLayout)
        MyBase.New(Parent)
    End Sub

    Public Overrides Sub Draw(ByVal Context As GraphicsContext)
        DrawArrow(Context, HeadBrush, Pen, Parent, BeginPoint, EndPoint, TwoWay)
        MyBase.Draw(Context)
    End Sub

    ''' <summary>
    ''' Returns the squared distance between the two points after the layout transform, not its
    ''' root, so compare it against squared thresholds.
    ''' </summary>
    Public Shared Function CalcLength(ByVal WHLayout As WarehouseLayout, ByVal BeginPoint As PointF, ByVal EndPoint As PointF) As Single
        Dim P(1) As PointF
        P(0) = BeginPoint
        P(1) = EndPoint
        WHLayout.Transform.TransformPoints(P)
        Return SqrF(P(1).X - P(0).X) + SqrF(P(1).Y - P(0).Y)
    End Function

    Public Shared Sub DrawArrow( _
        ByVal Context As GraphicsContext, _
        ByVal HeadBrush As System.Drawing.Brush, _
        ByVal Pen As System.Drawing.Pen, ByVal WHLayout As WarehouseLayout, _
        ByVal BeginPoint As System.Drawing.PointF, ByVal EndPoint As System.Drawing.PointF, _
        ByVal TwoWay As Boolean _
    )
        Dim P(1) As PointF
        P(0) = BeginPoint
        P(1) = EndPoint
        WHLayout.Transform.TransformPoints(P)
        Dim LengthSqr = SqrF(P(1).X - P(0).X) + SqrF(P(1).Y - P(0).Y)
        ' Arrows shorter than 2 drawing units (squared length under 4) are skipped entirely, heads
        ' and shaft alike.
        If (LengthSqr < 4) Then Return
        Dim Angle = Math.Atan2(EndPoint.Y - BeginPoint.Y, _
                               EndPoint.X - BeginPoint.X)
        ' Head length grows with the arrow but is capped at 16: a 20-unit arrow gives sqrt(400/5)
        ' = 8.9, while a 50-unit arrow gives sqrt(2500/5) = 22.4, which is clamped to 16.
        Dim HeadLength = Math.Min(16, Math.Sqrt(LengthSqr / 5))
        If (TwoWay) Then
            Dim P1 = P(0)
            ' Each head is a triangle with its tip on the endpoint and its two back corners
            ' HeadLength away, at PI/20 (9 degrees) either side of the shaft direction.
            Dim A1 = Angle - Math.PI / 20
            Dim P2 As New PointF( _
                P1.X + Math.Cos(A1) * HeadLength, _
                P1.Y + Math.Sin(A1) * HeadLength)
            Dim A3 = Angle + Math.PI / 20
            Dim P3 As New PointF( _
                P1.X + Math.Cos(A3) * HeadLength, _
                P1.Y + Math.Sin(A3) * HeadLength)
            Context.Graphics.FillPolygon(HeadBrush, New PointF() {P2, P1, P3})
        End If
        If (True) Then
            Dim P1 = P(1)
            Dim A1 = Angle - Math.PI / 20
            Dim P2 As New PointF( _
                P1.X - Math.Cos(A1) * HeadLength, _
                P1.Y - Math.Sin(A1) * HeadLength)
            Dim A3 = Angle + Math.PI / 20
            Dim P3 As New PointF( _
                P1.X - Math.Cos(A3) * HeadLength, _
                P1.Y - Math.Sin(A3) * HeadLength)
            Context.Graphics.FillPolygon(HeadBrush, New PointF() {P2, P1, P3})
        End If
        ' The shaft stops HeadLength - 1 short of each headed end, so the 2-unit pen ends just
        ' inside the triangle instead of showing past its tip; an unheaded start is drawn from the
        ' exact point.
        Context.Graphics.DrawLine(Pen, New PointF( _
                                  P(0).X + If(TwoWay, Math.Cos(Angle) * (HeadLength - 1), 0), _
                                  P(0).Y + If(TwoWay, Math.Sin(Angle) * (HeadLength - 1), 0)), _
                                  New PointF( _
                                  P(1).X - Math.Cos(Angle) * (HeadLength - 1), _
                                  P(1).Y - Math.Sin(Angle) * (HeadLength - 1)) _
                                  )
    End Sub

    Public Overrides Function ToString() As String
        ' Produces text such as "(1, 2) -> (5, 2)", with "<->" for two-way arrows.
        Return "(" & BeginPoint.X & ", " & BeginPoint.Y & ")" & _
               If(TwoWay, " <-> ", " -> ") & _
               "(" & EndPoint.X & ", " & EndPoint.Y & ")"
    End Function
End Class

End Namespace
