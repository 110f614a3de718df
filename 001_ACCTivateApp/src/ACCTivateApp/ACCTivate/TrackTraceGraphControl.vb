Namespace ACCTivateApp.ACCTivate

''' <summary>
''' Draws the graph an ITrackTraceSource describes: the root node in the first column of its own,
''' the nodes reached backward in columns to its left and those reached forward to its right, one
''' column a step, with an edge control between linked nodes. Clicks on a node are raised with the
''' node control as sender.
''' </summary>
Public Class TrackTraceGraph
  Inherits UserControl

  Private Const ColumnGap As Integer = 40
  Private Const RowGap As Integer = 10

  Private m_Nodes As New List(Of INodeControl)
  Private m_Edges As New List(Of IEdgeControl)

  Public Event NodeClick(sender As Object, e As MouseEventArgs)
  Public Event NodeDoubleClick(sender As Object, e As MouseEventArgs)

  Public Sub New()
    DoubleBuffered = True
  End Sub

  ''' <summary>
  ''' Scales a length given at 96 dpi to the control's resolution.
  ''' </summary>
  Public Function ToWidth(Value As Integer) As Integer
    Using G As Graphics = CreateGraphics()
      Return CInt(Value * G.DpiX / 96)
    End Using
  End Function

  Public Function ToHeight(Value As Integer) As Integer
    Using G As Graphics = CreateGraphics()
      Return CInt(Value * G.DpiY / 96)
    End Using
  End Function

  Public Sub Build(Source As ITrackTraceSource)
    m_Nodes.Clear()
    m_Edges.Clear()
    Dim Columns As New SortedDictionary(Of Integer, List(Of INodeControl))
    Dim Controls As New Dictionary(Of DataRow, INodeControl)
    If Source.Root IsNot Nothing Then
      Dim RootControl As INodeControl = Source.NewNodeControl(Me, Source.Root)
      Controls.Add(Source.Root, RootControl)
      Columns(0) = New List(Of INodeControl) From {RootControl}
      For Each Backward As Boolean In {True, False}
        Dim Level As New List(Of DataRow) From {Source.Root}
        Dim Column As Integer = 0
        Do While Level.Count > 0
          Column += If(Backward, -1, 1)
          Dim NextLevel As New List(Of DataRow)
          For Each Node As DataRow In Level
            For Each Edge As DataRow In Source.Edges(Node, Backward)
              Dim Other As DataRow = Source.Node(Edge, Backward)
              If Other Is Nothing Then Continue For
              Dim OtherControl As INodeControl = Nothing
              If Not Controls.TryGetValue(Other, OtherControl) Then
                OtherControl = Source.NewNodeControl(Me, Other)
                Controls.Add(Other, OtherControl)
                If Not Columns.ContainsKey(Column) Then Columns(Column) = New List(Of INodeControl)
                Columns(Column).Add(OtherControl)
                NextLevel.Add(Other)
              End If
              If Backward Then
                m_Edges.Add(Source.NewEdgeControl(Me, Edge, OtherControl, Controls(Node)))
              Else
                m_Edges.Add(Source.NewEdgeControl(Me, Edge, Controls(Node), OtherControl))
              End If
            Next
          Next
          Level = NextLevel
        Loop
      Next
    End If

    Dim X As Integer = ToWidth(RowGap)
    Dim Height As Integer = 0
    For Each Column As List(Of INodeControl) In Columns.Values
      Dim Y As Integer = ToHeight(RowGap)
      Dim Width As Integer = 0
      For Each N As INodeControl In Column
        N.Location = New Point(X, Y)
        Y += N.Size.Height + ToHeight(RowGap)
        Width = Math.Max(Width, N.Size.Width)
        m_Nodes.Add(N)
      Next
      Height = Math.Max(Height, Y)
      X += Width + ToWidth(ColumnGap)
    Next
    AutoScrollMinSize = New Size(X, Height)
    Invalidate()
  End Sub

  Protected Overrides Sub OnPaint(e As PaintEventArgs)
    MyBase.OnPaint(e)
    e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
    For Each E2 As IEdgeControl In m_Edges
      E2.Draw(e.Graphics)
    Next
    For Each N As INodeControl In m_Nodes
      N.Draw(e.Graphics)
    Next
  End Sub

  Private Function NodeAt(Location As Point) As INodeControl
    Dim P As New Point(Location.X - AutoScrollPosition.X, Location.Y - AutoScrollPosition.Y)
    Return m_Nodes.FirstOrDefault(Function(N) N.DisplayRectangle.Contains(P))
  End Function

  Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
    MyBase.OnMouseClick(e)
    Dim N As INodeControl = NodeAt(e.Location)
    If N IsNot Nothing Then RaiseEvent NodeClick(N, e)
  End Sub

  Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    Dim N As INodeControl = NodeAt(e.Location)
    If N IsNot Nothing Then RaiseEvent NodeDoubleClick(N, e)
  End Sub

End Class

End Namespace
