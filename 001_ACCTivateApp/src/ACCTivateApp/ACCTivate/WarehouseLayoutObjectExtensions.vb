' Geometry helpers for a warehouse layout, built on System.Drawing floating-point types: matrix
' mapping of points and rectangles, rectangle building and bounding, point snapping, line
' intersection and projection, and Base64 packing of coordinates. The snapping functions share a
' ByRef Distance and OutPoint, so a caller can chain several candidates and keep the nearest one
' within the radius. PointClosestTo does its work through the private FindPointClosestTo. Each
' Base64 encoder has a matching decoder that reads the same byte layout.
Imports System.Drawing.Drawing2D
Imports ACCTivate.ACCTivateInterfaces

Namespace ACCTivateApp.ACCTivate
    Public Module WarehouseLayoutObjectExtensions
        Public Function Sqr(ByVal X As Double) As Double
            Return X * X
        End Function

        Public Function SqrF(ByVal X As Single) As Single
            Return X * X
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function TransformPoint(ByVal Matrix As Matrix, ByVal Point As PointF) As PointF
            ' Matrix.TransformPoints only accepts an array and rewrites it in place, so the single
            ' point is wrapped in a one-element array and read back.
            Dim PointArray(0) As PointF

            PointArray(0) = Point
            Matrix.TransformPoints(PointArray)

            Return PointArray(0)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function TransformRectangle(ByVal Matrix As Matrix, ByVal Rect As RectangleF) As RectangleF
            ' Only the top-left and bottom-right corners are mapped. Width and height are the
            ' differences between the mapped corners, so a mirrored axis gives a negative extent.
            Dim RectPointsArray(1) As PointF

            RectPointsArray(0) = New PointF(Rect.X, Rect.Y)
            RectPointsArray(1) = New PointF(Rect.X + Rect.Width, Rect.Y + Rect.Height)
            Matrix.TransformPoints(RectPointsArray)

            Return New RectangleF(RectPointsArray(0).X, RectPointsArray(0).Y, _
                                  RectPointsArray(1).X - RectPointsArray(0).X, _
                                  RectPointsArray(1).Y - RectPointsArray(0).Y)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function ToRectangle(ByVal Rect As RectangleF) As Rectangle
            ' The left and top edges are floored and the right and bottom edges are ceiled, so the
            ' integer rectangle covers the float one. For example, X=1.5 and Width=2.2 give left 1
            ' and right Ceiling(3.7)=4, so the width is 3. Every value is clamped to the Integer
            ' range first.
            Return New Rectangle(Math.Max(Math.Min(Math.Floor(Rect.X), Integer.MaxValue), Integer.MinValue), _
                                 Math.Max(Math.Min(Math.Floor(Rect.Y), Integer.MaxValue), Integer.MinValue), _
                                 Math.Max(Math.Min(Math.Ceiling(Rect.X + Rect.Width) - Math.Floor(Rect.X), Integer.MaxValue), Integer.MinValue), _
                                 Math.Max(Math.Min(Math.Ceiling(Rect.Y + Rect.Height) - Math.Floor(Rect.Y), Integer.MaxValue), Integer.MinValue))
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function IsNearEqual(ByVal Value1 As Single, ByVal Value2 As Single) As Boolean
            Return Optimization.FloatBits.IsNearEqual(Value1, Value2)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function Sqr(ByVal Value As Single) As Single
            Return Value * Value
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function DistanceTo(ByVal Point1 As PointF, ByVal Point2 As PointF) As Single
            ' This is the Euclidean distance. For example, (0,0) to (3,4) gives Sqrt(9+16)=5.
            Return CSng(Math.Sqrt(Sqr(Point1.X - Point2.X) + Sqr(Point1.Y - Point2.Y)))
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function SnapTo(ByVal [InPoint] As PointF, ByVal Reference As PointF, ByVal Radius As Single, ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
            ' Distance is the best distance found so far, and a negative value means no candidate
            ' has been taken yet. A candidate wins only if it lies within Radius and is strictly
            ' closer. With Radius 5 and Distance -1, a point 3 away sets Distance to 3, and a
            ' later tie at 3 does not replace it.
            Dim PointDistance As Single = [InPoint].DistanceTo(Reference)

            If PointDistance <= Radius AndAlso (Distance < 0 OrElse PointDistance < Distance) Then
                Distance = PointDistance
                OutPoint = Reference

                Return True
            End If

            Return False
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function SnapToRightAngles(ByVal [InPoint] As PointF, ByVal Radius As Single, _
                                          ByVal Reference As PointF, ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
            Dim Result As Boolean = False

            ' Or is used instead of OrElse so that both axes are always tried. The vertical
            ' candidate replaces the horizontal one only if it is nearer, because both calls share
            ' Distance and OutPoint.
            Result = Result Or [InPoint].SnapToHorizontal(Radius, Reference, Distance, OutPoint)
            Result = Result Or [InPoint].SnapToVertical(Radius, Reference, Distance, OutPoint)

            Return Result
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function SnapToHorizontal(ByVal [InPoint] As PointF, ByVal Radius As Single, ByVal Reference As PointF, ByRef Distance As Single, _
                                         ByRef OutPoint As PointF) As Boolean
            ' The candidate takes the reference's X and keeps the input's Y, so its distance from
            ' the input equals this X gap. SnapTo still enforces the best-so-far rule.
            If Math.Abs(Reference.X - [InPoint].X) <= Radius Then
                Return [InPoint].SnapTo(New PointF(Reference.X, [InPoint].Y), Radius, Distance, OutPoint)
            End If

            Return False
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function SnapToVertical(ByVal [InPoint] As PointF, ByVal Radius As Single, ByVal Reference As PointF, ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
            ' The candidate keeps the input's X and takes the reference's Y.
            If Math.Abs(Reference.Y - [InPoint].Y) <= Radius Then
                Return [InPoint].SnapTo(New PointF([InPoint].X, Reference.Y), Radius, Distance, OutPoint)
            End If

            Return False
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function Union(ByVal Rectangle1 As RectangleF, ByVal Rectangle2 As RectangleF) As RectangleF
            ' Both rectangles are always included, even empty ones. A zero-size rectangle at the
            ' origin still stretches the union to reach the origin.
            Dim Location As New PointF(Math.Min(Rectangle1.X, Rectangle2.X), _
                                       Math.Min(Rectangle1.Y, Rectangle2.Y))

            Return New RectangleF(Location, New SizeF(Math.Max(Rectangle1.X + Rectangle1.Width, Rectangle2.X + Rectangle2.Width) - Location.X, _
                                                      Math.Max(Rectangle1.Y + Rectangle1.Height, Rectangle2.Y + Rectangle2.Height) - Location.Y))
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function CreateRectangleF(ByVal Point1 As PointF, ByVal Point2 As PointF) As RectangleF
            ' The two corners may be given in any order. Taking the min and max per axis keeps
            ' width and height non-negative.
            Dim Location As New PointF(Math.Min(Point1.X, Point2.X), Math.Min(Point1.Y, Point2.Y))
            Dim Corner As New PointF(Math.Max(Point1.X, Point2.X), Math.Max(Point1.Y, Point2.Y))

            Return New RectangleF(Location.X, Location.Y, Corner.X - Location.X, Corner.Y - Location.Y)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function IntersectionOf(ByVal Line1 As ILineF, ByVal Line2 As ILineF, ByRef Result As PointF, Optional ByVal VirtualIntersection As Boolean = False) As Boolean

            Dim Line1VX As Single = Line1.Point2.X - Line1.Point1.X
            Dim Line1VY As Single = Line1.Point2.Y - Line1.Point1.Y
            Dim Line2VX As Single = Line2.Point2.X - Line2.Point1.X
            Dim Line2VY As Single = Line2.Point2.Y - Line2.Point1.Y

            ' Line1_N is the negated cross product of the two direction vectors, and Line2_N is
            ' its exact negation. Both are zero together, so the single zero test also guards the
            ' second division. Parallel lines, collinear lines and zero-length lines all return
            ' False.
            Dim Line1_N As Single = Line2VX * Line1VY - Line2VY * Line1VX
            Dim Line2_N As Single = Line2VY * Line1VX - Line2VX * Line1VY

            Dim t0, t1 As Single

            If Line1_N = 0 Then Return False

            ' t0 is the parameter along Line2 and t1 is the parameter along Line1. For example,
            ' Line1 (0,0)-(2,0) and Line2 (1,-1)-(1,1) give Line1_N=-4 and Line2_N=4, with t0=0.5
            ' and t1=0.5, so the result is (1,0).
            t0 = (Line1VX * (Line2.Point1.Y - Line1.Point1.Y) + _
                  Line1VY * (Line1.Point1.X - Line2.Point1.X)) / Line1_N
            t1 = (Line2VX * (Line1.Point1.Y - Line2.Point1.Y) + _
                  Line2VY * (Line2.Point1.X - Line1.Point1.X)) / Line2_N

            ' When VirtualIntersection is set, both lines are treated as infinite and the range
            ' test is skipped.
            If VirtualIntersection OrElse _
               (t0 >= 0 AndAlso t0 <= 1 AndAlso _
                t1 >= 0 AndAlso t1 <= 1) Then
                Result = New PointF(Line1.Point1.X + (t1 * Line1VX), _
                                    Line1.Point1.Y + (t1 * Line1VY))

                Return True
            End If

            Return False
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function PointClosestTo(ByVal Line As ILineF, ByVal [Point] As PointF, _
                                       ByRef T As Single, Optional ConstrainToSegment As Boolean = True, _
                                       Optional ByVal SnapToHoriz As Boolean = False, Optional ByVal SnapToVert As Boolean = False) As PointF
            Dim Result As PointF

            ' In horizontal mode only the X offset is projected. If that projection gets clamped
            ' to an endpoint, the code falls through to the full projection, which also overwrites
            ' T. SnapToHoriz takes precedence over SnapToVert.
            If SnapToHoriz Then
                If FindPointClosestTo(Line, [Point], [Point].X - Line.Point1.X, 0, ConstrainToSegment, T, Result) Then
                    Return Result
                End If
            ElseIf SnapToVert Then
                If FindPointClosestTo(Line, [Point], 0, [Point].Y - Line.Point1.Y, ConstrainToSegment, T, Result) Then
                    Return Result
                End If
            End If

            ' The full projection's return value is ignored. Result and T are filled in either
            ' way.
            FindPointClosestTo(Line, [Point], [Point].X - Line.Point1.X, [Point].Y - Line.Point1.Y, ConstrainToSegment, T, Result)

            Return Result
        End Function

        Private Function FindPointClosestTo(ByVal Line As ILineF, ByVal [Point] As PointF, ByVal PDX As Single, ByVal PDY As Single, _
                                            ByVal ConstrainToSegment As Boolean, ByRef T As Single, ByRef Result As PointF) As Boolean
            Dim LineVX As Single = Line.Point2.X - Line.Point1.X
            Dim LineVY As Single = Line.Point2.Y - Line.Point1.Y
            Dim DotProduct As Single = PDX * LineVX + PDY * LineVY
            Dim LineMagSqr As Single = LineVX * LineVX + LineVY * LineVY

            ' T is the projection of the offset onto the line, scaled so that Point1 is 0 and
            ' Point2 is 1. For a line (0,0)-(10,0) and point (4,3), this gives 40/100=0.4 and the
            ' point (4,0). A zero-length line gets T=0, which is Point1.
            T = If(LineMagSqr <> 0, DotProduct / LineMagSqr, 0)

            If ConstrainToSegment Then
                ' A clamped result returns False. This includes T exactly 0, which is what lets
                ' PointClosestTo fall back to the full projection.
                If T <= 0 Then
                    T = 0
                    Result = Line.Point1

                    Return False
                ElseIf T >= 1 Then
                    T = 1
                    Result = Line.Point2

                    Return False
                End If
            End If

            Result = New PointF(Line.Point1.X + (T * LineVX), Line.Point1.Y + (T * LineVY))

            Return True
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function ToBase64(ByVal Point As PointF) As String
            ' The 8 bytes hold X and then Y, in the machine's byte order as produced by
            ' BitConverter.
            Dim Bytes(7) As Byte

            Array.Copy(BitConverter.GetBytes(Point.X), 0, Bytes, 0, 4)
            Array.Copy(BitConverter.GetBytes(Point.Y), 0, Bytes, 4, 4)

            Return Convert.ToBase64String(Bytes)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function ToBase64(ByVal Value As Single) As String
            ' Four bytes always encode to an 8-character Base64 string.
            Dim Bytes(3) As Byte

            Array.Copy(BitConverter.GetBytes(Value), 0, Bytes, 0, 4)

            Return Convert.ToBase64String(Bytes)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function Base64ToPointF(ByVal Value As String) As PointF
            ' In VB, Nothing also compares equal to "", so a missing value decodes to
            ' PointF.Empty. Malformed Base64 makes FromBase64String throw, and a result shorter
            ' than 8 bytes makes ToSingle throw.
            If Value = "" Then Return PointF.Empty

            Dim Bytes() As Byte = Convert.FromBase64String(Value)
            Dim Result As PointF

            Result.X = BitConverter.ToSingle(Bytes, 0)
            Result.Y = BitConverter.ToSingle(Bytes, 4)

            Return Result
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function Base64ToSingle(ByVal Value As String) As Single
            ' Only the first 4 bytes are read, so passing a string made by the PointF encoder
            ' returns that point's X.
            If Value = "" Then Return 0

            Dim Bytes() As Byte = Convert.FromBase64String(Value)

            Return BitConverter.ToSingle(Bytes, 0)
        End Function
        <System.Runtime.CompilerServices.Extension()>
        Public Function Base64ToSingle(ByVal Value As String, ByVal DefaultValue As Single) As Single
            ' This overload is the same as the one above, except that an empty or Nothing input
            ' returns the supplied DefaultValue instead of 0.
            If Value = "" Then Return DefaultValue

            Dim Bytes() As Byte = Convert.FromBase64String(Value)

            Return BitConverter.ToSingle(Bytes, 0)
        End Function
    End Module
End Namespace
