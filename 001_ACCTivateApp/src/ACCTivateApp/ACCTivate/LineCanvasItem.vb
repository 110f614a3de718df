' A straight item between BeginPoint and EndPoint, in design units, that can show a boxed label
' with its scaled length at its midpoint. The label is measured and placed in drawing pixels
' through the parent's Transform. It is then mapped back with InverseTransform so GetBounds can
' include it alongside the endpoints. Hit testing tries the two endpoint handles first and only
' then the line body.
Imports System.Drawing.Drawing2D

Namespace ACCTivateApp.ACCTivate

Public MustInherit Class LineCanvasItem
    Inherits CanvasItem
    Implements ILineF

    Public BeginPoint As PointF
    Public EndPoint As PointF

    Public Sub New(ByVal Parent As WarehouseLayout)
        MyBase.New(Parent)
    End Sub

    Private m_ShowLength As Boolean

    Public Property ShowLength() As Boolean
        Get
            Return m_ShowLength
        End Get
        Set(ByVal Value As Boolean)
            ' The item is invalidated only while the flag is True, before clearing it and after
            ' setting it, because GetBounds includes the label area only then.
            If (Value = m_ShowLength) Then Return
            If (m_ShowLength) Then
                Parent.Invalidate(Me)
            End If
            m_ShowLength = Value
            If (m_ShowLength) Then
                Parent.Invalidate(Me)
            End If
        End Set
    End Property

    Public Overrides Function GetBounds() As System.Drawing.RectangleF
        Dim bounds = MyBase.GetBounds()
        If (m_ShowLength) Then
            bounds = bounds.Union(LengthLabelBoundsInDesignUnits)
        End If
        Return bounds
    End Function

    Private ReadOnly Property LengthLabelBounds() As Rectangle
        Get
            Dim TextSize = TextRenderer.MeasureText(LengthString, Parent.Font)
            Dim P(0) As PointF
            ' The label is centred on the segment midpoint in drawing units; for a 40 by 14 text
            ' at (100, 50), the box starts at (80, 43).
            P(0) = New PointF((BeginPoint.X + EndPoint.X) / 2, (BeginPoint.Y + EndPoint.Y) / 2)
            Parent.Transform.TransformPoints(P)
            Dim Loc As New Point(P(0).X - CLng(TextSize.Width) \ 2, _
                                 P(0).Y - CLng(TextSize.Height) \ 2)
            Return New Rectangle(Loc.X, Loc.Y, TextSize.Width, TextSize.Height)
        End Get
    End Property

    Private ReadOnly Property LengthLabelBoundsInDesignUnits() As RectangleF
        Get
            ' Converts the pixel box to design units so it can be unioned with the design-unit
            ' endpoint bounds.
            Return Parent.InverseTransform.TransformRectangle(LengthLabelBounds)
        End Get
    End Property

    Protected Sub DrawLengthLabel(ByVal Context As GraphicsContext)
        Dim bounds = LengthLabelBounds
        Dim PrevSmoothingMode = Context.Graphics.SmoothingMode
        ' Smoothing is set to Default only while the box is drawn, so its edges stay crisp, and is
        ' restored in Finally even if drawing throws; the text is drawn afterwards with the
        ' caller's mode.
        Try
            Context.Graphics.SmoothingMode = SmoothingMode.Default
            Context.Graphics.FillRectangle(Brushes.White, bounds.X, bounds.Y, bounds.Width, bounds.Height)
            Context.Graphics.DrawRectangle(Pens.Black, bounds.X, bounds.Y, bounds.Width, bounds.Height)
        Finally
            Context.Graphics.SmoothingMode = PrevSmoothingMode
        End Try
        TextRenderer.DrawText(Context.Graphics, LengthString, Parent.Font, _
                              New Point(bounds.X, bounds.Y), Color.Black)
    End Sub

    Public ReadOnly Property LengthString() As String
        Get
            ' Multiplies the design length by the layout's ScaleValue and shows one decimal,
            ' adding the unit after a space only when the unit is not empty: a 3-4 segment at
            ' scale 2 with unit "m" gives "10.0 m".
            Return (Length * Parent.ScaleValue).ToString("0.0") & If(Parent.ScaleUnit <> "", " " & Parent.ScaleUnit, "")
        End Get
    End Property

    Public Function SnapTo(ByVal InPoint As PointF, ByVal Radius As Single, ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
        ' Uses Or rather than OrElse, so the end point is still tried after the begin point snaps;
        ' both calls share Distance and OutPoint by reference.
        Dim Snap = InPoint.SnapTo(BeginPoint, Radius, Distance, OutPoint)
        Snap = Snap Or InPoint.SnapTo(EndPoint, Radius, Distance, OutPoint)
        Return Snap
    End Function

    Public ReadOnly Property LengthSqr() As Single
        Get
            Return SqrF(EndPoint.X - BeginPoint.X) + SqrF(EndPoint.Y - BeginPoint.Y)
        End Get
    End Property


    Public ReadOnly Property Length() As Single
        Get
            Return Math.Sqrt(LengthSqr)
        End Get
    End Property

    Public Overrides ReadOnly Property PointCount() As Integer
        Get
            Return 2
        End Get
    End Property

    Default Public Overrides Property Point(ByVal Index As Integer) As System.Drawing.PointF
        Get
            ' Index 0 is BeginPoint; any other index reads or writes EndPoint.
            Return If(Index = 0, BeginPoint, EndPoint)
        End Get
        Set(ByVal Value As System.Drawing.PointF)
            If (Index = 0) Then
                BeginPoint = Value
            Else
                EndPoint = Value
            End If
        End Set
    End Property

    Public Function DistanceTo(ByVal Point As PointF) As Single
        Return Me.PointClosestTo(Point, 0!, True, False, False).DistanceTo(Point)
    End Function

    Private ReadOnly Property Point1F() As PointF Implements ILineF.Point1
        Get
            Return Me.BeginPoint
        End Get
    End Property

    Private ReadOnly Property Point2F() As PointF Implements ILineF.Point2
        Get
            Return Me.EndPoint
        End Get
    End Property

    Public Overrides Function HitTest(ByVal ReferencePoint As PointF, _
                                      ByVal RadiusInDesignUnits As Single, _
                                      ByRef Distance As Single, _
                                      ByRef Result As HitTestResult) As Boolean
        ' Endpoint handles take precedence: a hit on either returns at once, so a position near an
        ' end reports that point's index rather than -1.
        Dim Hit = MyBase.HitTest(ReferencePoint, RadiusInDesignUnits, Distance, Result)
        If (Hit) Then Return Hit

        Dim T As Single = 0
        Dim PointOnLine = Me.PointClosestTo(ReferencePoint, T, True, False, False)

        Dim d = ReferencePoint.DistanceTo(PointOnLine)
        If (d <= RadiusInDesignUnits AndAlso (Distance < 0 OrElse d < Distance)) Then
            ' A body hit carries the closest point and its T from PointClosestTo, with point index
            ' -1.
            Result = New HitTestResult(Me, PointOnLine, T, -1)
            Distance = d
            Hit = True
        End If

        Return Hit

    End Function

    Public Overrides Sub Draw(ByVal Context As GraphicsContext)
        ' Draws the label first, then the base class's endpoint dots over it.
        If (m_ShowLength) Then DrawLengthLabel(Context)
        MyBase.Draw(Context)
    End Sub
End Class

End Namespace
