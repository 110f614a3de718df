Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Draws a trace left to right: the root in one column, the nodes reached backward in the
    ''' columns to its left and those reached forward to its right, one below the other. Edges are
    ''' drawn under the nodes. A click on a node raises NodeClick (or NodeDoubleClick) with the node
    ''' as sender and the mouse at screen coordinates.
    ''' </summary>
    Public Class TrackTraceGraph
        Inherits Panel

        ''' <summary>
        ''' The sender is the INodeControl under the pointer, not the panel. The args keep the
        ''' button, click count and wheel delta of the original event, but X and Y are converted to
        ''' screen coordinates.
        ''' </summary>
        Public Event NodeClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Public Event NodeDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)

        ''' <summary>
        ''' Keyed by DataRow, so a row reached along several edges or in both walks gets exactly one
        ''' control.
        ''' </summary>
        Private m_Nodes As New Dictionary(Of DataRow, INodeControl)
        ''' <summary>
        ''' Column offset from the root, which sits at 0: the backward walk gives negative columns
        ''' and the forward walk positive ones.
        ''' </summary>
        Private m_Columns As New Dictionary(Of INodeControl, Integer)
        ''' <summary>
        ''' Edges are painted in list order, which is the order the walks discovered them.
        ''' </summary>
        Private m_Edges As New List(Of IEdgeControl)

        Public Sub New()
            ' Double buffering paints each frame off screen first, so the edges and the nodes
            ' drawn over them appear together.
            DoubleBuffered = True
        End Sub

        ''' <summary>
        ''' Converts a length given at 96 DPI to device pixels; for example, 24 at 144 DPI gives 36.
        ''' </summary>
        Public Function ToWidth(ByVal Value As Integer) As Integer
            Using G = CreateGraphics()
                Return CInt(Value * G.DpiX / 96)
            End Using
        End Function

        Public Function ToHeight(ByVal Value As Integer) As Integer
            Using G = CreateGraphics()
                Return CInt(Value * G.DpiY / 96)
            End Using
        End Function

        ''' <summary>
        ''' Each call throws away the previous graph. With no root, the panel ends up empty and
        ''' Arrange resets the scroll size.
        ''' </summary>
        Public Sub Build(ByVal Source As ITrackTraceSource)
            m_Nodes.Clear()
            m_Columns.Clear()
            m_Edges.Clear()
            If Source.Root IsNot Nothing Then
                Dim Root = Source.NewNodeControl(Me, Source.Root)
                m_Nodes.Add(Source.Root, Root)
                m_Columns.Add(Root, 0)
                ' The backward walk runs first. A node that walk already placed keeps its negative
                ' column if the forward walk reaches it again, and only the new edge is added.
                Walk(Source, True)
                Walk(Source, False)
            End If
            Arrange()
            Invalidate()
        End Sub

        ''' <summary>
        ''' Breadth-first from the root in one direction, so each new node gets the column of the
        ''' node it was first reached from, plus or minus one. Seen tracks edge rows, not nodes, so
        ''' a node reached by two edges gets both edges but only one control.
        ''' </summary>
        Private Sub Walk(ByVal Source As ITrackTraceSource, ByVal Backward As Boolean)
            Dim Seen As New HashSet(Of DataRow)
            Dim Queue As New Queue(Of DataRow)
            Queue.Enqueue(Source.Root)
            While Queue.Count > 0
                Dim Node = Queue.Dequeue()
                ' Always present, because every row is put in m_Nodes before it is queued.
                Dim Control = m_Nodes(Node)
                For Each Edge In Source.Edges(Node, Backward)
                    If Not Seen.Add(Edge) Then Continue For
                    Dim Other = Source.Node(Edge, Backward)
                    ' The edge is already in Seen at this point, so an edge with no far end is
                    ' skipped for the rest of this walk.
                    If Other Is Nothing Then Continue For
                    If Not m_Nodes.ContainsKey(Other) Then
                        Dim OtherControl = Source.NewNodeControl(Me, Other)
                        m_Nodes.Add(Other, OtherControl)
                        ' Example: the root is at 0, its backward neighbour at -1 and that node's
                        ' neighbour at -2; forward neighbours are at 1, 2 and so on.
                        m_Columns.Add(OtherControl, m_Columns(Control) + If(Backward, -1, 1))
                        Queue.Enqueue(Other)
                    End If
                    ' Arguments are passed earlier-node first in both walks, so an edge's ends
                    ' have the same order whichever walk found it.
                    If Backward Then
                        m_Edges.Add(Source.NewEdgeControl(Me, Edge, m_Nodes(Other), Control))
                    Else
                        m_Edges.Add(Source.NewEdgeControl(Me, Edge, Control, m_Nodes(Other)))
                    End If
                Next
            End While
        End Sub

        ''' <summary>
        ''' Every column gets the width of the widest node. X is Gap + (Column − MinColumn)·(Width +
        ''' Gap): with Gap 24, Width 100 and MinColumn −2, column −2 sits at x 24 and the root at
        ''' 272. Within a column, nodes stack downward in enumeration order with VGap between them.
        ''' </summary>
        Private Sub Arrange()
            Dim Gap = ToWidth(24), VGap = ToHeight(8)
            ' Min and Max throw on an empty sequence, so an empty graph has to return here.
            If m_Nodes.Count = 0 Then AutoScrollMinSize = Size.Empty : Return
            Dim MinColumn = m_Columns.Values.Min()
            Dim Width = m_Nodes.Values.Max(Function(N) N.Size.Width)
            Dim Tops As New Dictionary(Of Integer, Integer)
            Dim Extent As New Size(0, 0)
            For Each N In m_Nodes.Values
                Dim Column = m_Columns(N)
                If Not Tops.ContainsKey(Column) Then Tops(Column) = VGap
                N.Location = New Point(Gap + (Column - MinColumn) * (Width + Gap), Tops(Column))
                Tops(Column) += N.Size.Height + VGap
                Extent = New Size(Math.Max(Extent.Width, N.Location.X + N.Size.Width + Gap), Math.Max(Extent.Height, Tops(Column)))
            Next
            AutoScrollMinSize = Extent
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' AutoScrollPosition is zero or negative when scrolled, so this shifts layout
            ' coordinates into client coordinates.
            e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
            For Each E2 In m_Edges
                E2.Draw(e.Graphics)
            Next
            For Each N In m_Nodes.Values
                N.Draw(e.Graphics)
            Next
        End Sub

        Private Function NodeAt(ByVal P As Point) As INodeControl
            ' Undoes the paint offset so the client point can be compared with layout-space
            ' rectangles.
            P.Offset(-AutoScrollPosition.X, -AutoScrollPosition.Y)
            Return m_Nodes.Values.FirstOrDefault(Function(N) N.DisplayRectangle.Contains(P))
        End Function

        Private Function ScreenArgs(ByVal e As MouseEventArgs) As MouseEventArgs
            Dim P = PointToScreen(e.Location)
            Return New MouseEventArgs(e.Button, e.Clicks, P.X, P.Y, e.Delta)
        End Function

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim N = NodeAt(e.Location)
            If N IsNot Nothing Then RaiseEvent NodeClick(N, ScreenArgs(e))
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim N = NodeAt(e.Location)
            If N IsNot Nothing Then RaiseEvent NodeDoubleClick(N, ScreenArgs(e))
        End Sub
    End Class
End Namespace
