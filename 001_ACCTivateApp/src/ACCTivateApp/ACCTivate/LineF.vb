' A plain pair of points used for geometry, exposing both points through ILineF.
Namespace ACCTivateApp.ACCTivate

Public Structure LineF
    Implements ILineF
    Public Point1 As PointF
    Public Point2 As PointF

    Public Sub New(ByVal Point1 As PointF, ByVal Point2 As PointF)
        Me.Point1 = Point1
        Me.Point2 = Point2
    End Sub

    Private ReadOnly Property Point1F() As PointF Implements ILineF.Point1
        Get
            Return Point1
        End Get
    End Property

    Private ReadOnly Property Point2F() As PointF Implements ILineF.Point2
        Get
            Return Point2
        End Get
    End Property

    ''' <summary>
    ''' Returns the unit direction from Point1 to Point2, not a rise-over-run ratio.
    ''' </summary>
    Public Function Slope() As Vector2F
        Dim d As New Vector2F(Me.Point2.X - Me.Point1.X, _
                              Me.Point2.Y - Me.Point1.Y)
        d.Normalize()
        Return d
    End Function

    ''' <summary>
    ''' Linear interpolation: T 0 gives Point1 and T 1 gives Point2; for (0,0)-(10,4), T 0.25 gives
    ''' (2.5, 1).
    ''' </summary>
    Public Function PointAlongLine(ByVal T As Single) As PointF
        Dim Result As New PointF(Me.Point1.X + (Me.Point2.X - Me.Point1.X) * T, _
                                 Me.Point1.Y + (Me.Point2.Y - Me.Point1.Y) * T)
        Return Result
    End Function
End Structure

End Namespace
