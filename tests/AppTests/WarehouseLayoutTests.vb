Imports System.Drawing
Imports ACCTivateApp.ACCTivate

''' <summary>Warehouse layout: walking routes through a layout and saving it as XML.</summary>
<TestFixture>
Public Class WarehouseLayoutTests
    Private ReadOnly A As Guid = Guid.NewGuid(), B As Guid = Guid.NewGuid(), C As Guid = Guid.NewGuid(), D As Guid = Guid.NewGuid(), E As Guid = Guid.NewGuid()

    ''' <summary>
    ''' A square aisle of four one-way arrows walked clockwise, (0,0) to (100,0) to (100,100) to
    ''' (0,100) and back, with five locations just beside it: A on the top, B and C on the right
    ''' side (B nearer the top), D on the bottom, E on the left.
    ''' </summary>
    Private Function SquareLayout() As WarehouseLayout
        Dim Layout As New WarehouseLayout
        Dim Corners = {New PointF(0, 0), New PointF(100, 0), New PointF(100, 100), New PointF(0, 100)}
        For I As Integer = 0 To 3
            Dim Arrow As New ArrowCanvasItem(Layout)
            Arrow.BeginPoint = Corners(I)
            Arrow.EndPoint = Corners((I + 1) Mod 4)
            Layout.Add(Arrow)
        Next
        Dim Places = {New PointF(50, -5), New PointF(105, 30), New PointF(105, 70), New PointF(50, 105), New PointF(-5, 50)}
        Dim Ids = {A, B, C, D, E}
        For I As Integer = 0 To 4
            Dim Record As New WarehouseLayout.WHLocationRecord(ChrW(AscW("A"c) + I), "", "", Ids(I), False, False)
            Layout.Add(New WHLocationCanvasItem(Layout, Places(I), Layout.Font, Record))
        Next
        Layout.FindPathPoints()
        Return Layout
    End Function

    <Test>
    Public Sub SortGivesTheWalkingOrderAndItsLength()
        ' By hand: every arrow is one-way, so the only way round is clockwise, and a closed walk
        ' that reaches all five locations goes round the square once: 4 x 100 = 400 (scale 1).
        ' Clockwise from the top the locations come A, B, C, D, E; C is the fixed start, so the
        ' order is C, D, E, A, B.
        Dim Length As Decimal, Unit As String = Nothing
        Dim Route = WarehouseLayoutCalculator.Sort(SquareLayout(), New List(Of Guid) From {C, E, A, D, B}, 1, Length, Unit)
        Assert.AreEqual({C, D, E, A, B}, Route.ToArray())
        Assert.AreEqual(400D, Math.Round(Length, 2))
    End Sub

    <Test>
    Public Sub LayoutSavedAsXmlLoadsBackEqual()
        Dim Xml As String = SquareLayout().ToXml()
        Dim Loaded As New WarehouseLayout
        Loaded.FromXml(Xml)
        Assert.AreEqual(4, Loaded.Arrows.Count)
        Assert.AreEqual(5, Loaded.Locations.Count)
        Assert.AreEqual(Xml, Loaded.ToXml())
    End Sub

    <Test>
    Public Sub SortOfNoLocationsGivesAnEmptyRoute()
        Dim Length As Decimal = 1, Unit As String = Nothing
        Dim Route = WarehouseLayoutCalculator.Sort(SquareLayout(), New List(Of Guid), 0, Length, Unit)
        Assert.AreEqual(0, Route.Count)
        Assert.AreEqual(0D, Length)
    End Sub

    ' Ends of each line of the layout after a line is drawn over the middle of (0,0)-(100,0), as
    ' the editor checks a drawn line.
    Private Function LinesAfterDrawingOver(Of T As LineCanvasItem)(ByVal Make As Func(Of WarehouseLayout, T), ByVal Lines As Func(Of WarehouseLayout, IEnumerable(Of T))) As String()
        Dim Layout As New WarehouseLayout
        Dim Existing = Make(Layout), Drawn = Make(Layout)
        Existing.BeginPoint = New PointF(0, 0)
        Existing.EndPoint = New PointF(100, 0)
        Layout.Add(Existing)
        Drawn.BeginPoint = New PointF(20, 0)
        Drawn.EndPoint = New PointF(60, 0)
        Layout.Add(Drawn)
        Layout.ValidateItem(Drawn)
        Return Lines(Layout).Select(Function(L) L.BeginPoint.X & "-" & L.EndPoint.X).OrderBy(Function(S) S).ToArray()
    End Function

    <Test>
    Public Sub ArrowDrawnOverPartOfAnotherCutsItWithoutOverlap()
        Assert.AreEqual({"0-20", "20-60", "60-100"}, LinesAfterDrawingOver(Function(L) New ArrowCanvasItem(L), Function(L) L.Arrows))
    End Sub

    <Test>
    Public Sub BoundaryDrawnOverPartOfAnotherCutsItWithoutOverlap()
        Assert.AreEqual({"0-20", "20-60", "60-100"}, LinesAfterDrawingOver(Function(L) New BoundaryCanvasItem(L), Function(L) L.Boundaries))
    End Sub
End Class
