' Builds and draws a track/trace graph. Two ITrackTraceSource classes turn data into node rows and
' edge rows and create NodeControl and EdgeControl objects, which paint themselves on a Graphics
' passed in by TrackTraceGraph. A source provides what is needed to walk the graph: the Root row,
' the Edges leaving a node in one direction, the Node at the far end of an edge, and a control for
' each node and edge. AssemblyTrackTraceSource takes nodes as distinct product/lot pairs from an
' existing detail table and links them through shared DocID values.
' ProductComponentTrackTraceSource loads product-to-component links from the database by recursive
' queries when it is constructed.
Namespace ACCTivateApp.ACCTivate

Public Class NodeControl
  Implements INodeControl

  ''' <summary>
  ''' Outline cached on the first Draw, using the location and size at that moment.
  ''' </summary>
  Private m_Path As Drawing2D.GraphicsPath

  Protected m_NodeRow As DataRow
  Protected m_ForeColor As Color = SystemColors.WindowText
  Protected m_BorderColor As Color = SystemColors.WindowText
  Protected m_BorderBackColor As Color = SystemColors.Window
  Protected m_Location As Point
  Protected m_Size As Size
  Protected m_Text As String
  Protected m_Font As Font
  Protected m_Padding As Padding
  Protected m_BorderRadius As Integer = 4
  Protected Const PaddingAmount = 3

  ''' <summary>
  ''' Location starts at the origin. Size is computed only in the Text setter, so Text must be set
  ''' after construction, as both subclasses do.
  ''' </summary>
  Public Sub New(Parent As TrackTraceGraph, NodeRow As DataRow)
    m_NodeRow = NodeRow
    Me.Location = New Point(0, 0)
    m_Font = Parent.Font
    m_Padding = New Padding(Parent.ToWidth(PaddingAmount), Parent.ToHeight(PaddingAmount), Parent.ToWidth(PaddingAmount), Parent.ToHeight(PaddingAmount))
  End Sub

  Public Property Text As String
    Get
      Return m_Text
    End Get
    Set(value As String)
      m_Text = value
      ' Size is the measured text plus padding on each side; text measuring 60x15 with 3-pixel
      ' padding all round gives 66x21.
      m_Size = TextRenderer.MeasureText(m_Text, m_Font)
      m_Size = New Size(m_Size.Width + m_Padding.Left + m_Padding.Right, m_Size.Height + m_Padding.Top + m_Padding.Bottom)
    End Set
  End Property

  Private ReadOnly Property Flags As TextFormatFlags
    Get
      Return TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoClipping Or TextFormatFlags.VerticalCenter
    End Get
  End Property

  Public ReadOnly Property NodeRow As DataRow Implements INodeControl.NodeRow
    Get
      Return m_NodeRow
    End Get
  End Property

  Private ReadOnly Property DisplayRectangle As Rectangle Implements INodeControl.DisplayRectangle
    Get
      Return New Rectangle(m_Location, m_Size)
    End Get
  End Property

  Public Property Location As Point Implements INodeControl.Location
    Get
      Return m_Location
    End Get
    Set(value As Point)
      m_Location = value
    End Set
  End Property

  Public ReadOnly Property Size As Size Implements INodeControl.Size
    Get
      Return m_Size
    End Get
  End Property

  Public Sub Draw(G As Graphics) Implements INodeControl.Draw
    G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    If m_Path Is Nothing Then m_Path = RoundedPanel.RoundedRectangle(DisplayRectangle, m_BorderRadius)
    Using B As New SolidBrush(m_BorderBackColor)
      G.FillPath(B, m_Path)
    End Using
    Using P As New Pen(m_BorderColor)
      G.DrawPath(P, m_Path)
    End Using
    ' Text is centered in the node rectangle minus padding, drawn on the fill color.
    TextRenderer.DrawText(G, m_Text, m_Font, New Rectangle(DisplayRectangle.X + m_Padding.Left, DisplayRectangle.Y + m_Padding.Top, DisplayRectangle.Width - m_Padding.Left - m_Padding.Right, DisplayRectangle.Height - m_Padding.Top - m_Padding.Bottom), m_ForeColor, m_BorderBackColor, Flags)
  End Sub

End Class

Public Class AssemblyNodeControl
  Inherits NodeControl

  Public Sub New(Parent As TrackTraceGraph, NodeRow As DataRow)
    MyBase.New(Parent, NodeRow)
    ' The root node gets the Odd theme color and every other node the Even one, so the starting
    ' node stands out.
    m_BorderBackColor = If(CBool(NodeRow!Root), AcctivateColors.ThemeGridForeColorOdd, AcctivateColors.ThemeGridForeColorEven)
    ' The lot number is appended after a colon only when its string form is non-empty; product A
    ' with lot L1 shows "A: L1", and with no lot just "A".
    Me.Text = NodeRow!ProductID & If(NodeRow!LotNumber & "" <> "", ": " & NodeRow!LotNumber, "")
  End Sub

End Class

Public Class ProductComponentNodeControl
  Inherits NodeControl

  Public Sub New(Parent As TrackTraceGraph, NodeRow As DataRow)
    MyBase.New(Parent, NodeRow)
    m_BorderBackColor = If(CBool(NodeRow!Root), AcctivateColors.ThemeGridForeColorOdd, AcctivateColors.ThemeGridForeColorEven)
    Me.Text = NodeRow!ProductID
  End Sub

End Class

Public Class EdgeControl
  Implements IEdgeControl

  Private m_Edge As DataRow
  Private m_FromControl As INodeControl
  Private m_ToControl As INodeControl

  Public ForeColor As Color = SystemColors.WindowText

  Public Sub New(Edge As DataRow, FromControl As INodeControl, ToControl As INodeControl)
    m_Edge = Edge
    m_FromControl = FromControl
    m_ToControl = ToControl
  End Sub

  ReadOnly Property Edge As DataRow Implements IEdgeControl.Edge
    Get
      Return m_Edge
    End Get
  End Property

  ReadOnly Property FromControl As INodeControl Implements IEdgeControl.FromControl
    Get
      Return m_FromControl
    End Get
  End Property

  ReadOnly Property ToControl As INodeControl Implements IEdgeControl.ToControl
    Get
      Return m_ToControl
    End Get
  End Property

  Public Sub Draw(G As Graphics) Implements IEdgeControl.Draw
    Using P As New Pen(ForeColor)
      ' The line runs from the middle of the source node's right edge to the middle of the
      ' target's left edge. A source at (10,20) sized 50x20 and a target at (100,40) sized 40x20
      ' give a line from (59,30) to (100,50).
      G.DrawLine(P, New Point(FromControl.Location.X + FromControl.Size.Width - 1, FromControl.Location.Y + FromControl.Size.Height \ 2), New Point(ToControl.Location.X, ToControl.Location.Y + ToControl.Size.Height \ 2))
    End Using
  End Sub

End Class

Public Class AssemblyTrackTraceSource
  Implements ITrackTraceSource

  Private m_Root As DataRow
  Private m_Edges As DataTable
  Private m_LotView As DataView
  Private m_DocView As DataView

  Private m_Nodes As DataTable
  Private m_NodeView As DataView

  ''' <summary>
  ''' Passes on the trace's detail table and the product/lot pair of its starting item.
  ''' </summary>
  Public Sub New(Trace As Documents.InventoryLotSerialTrace)
    Me.New(Trace.DetailTable, Trace.GUIDProduct, Trace.GUIDINVLotSerial)
  End Sub

  Public Sub New(Table As DataTable, GUIDProduct As Guid?, GUIDINVLotSerial As Guid?)
    m_Edges = Table
    ' These two sorted views act as indexes: m_LotView finds rows by product, lot and record type,
    ' and m_DocView by document and record type. Edges and Node then look rows up with Find
    ' instead of scanning.
    m_LotView = New DataView(Table, "", "GUIDProduct, GUIDINVLotSerial, RecordType", DataViewRowState.CurrentRows)
    m_DocView = New DataView(Table, "", "DocID, RecordType", DataViewRowState.CurrentRows)

    m_Nodes = New DataTable
    m_Nodes.Columns.Add("GUIDProduct", GetType(Guid))
    m_Nodes.Columns.Add("GUIDINVLotSerial", GetType(Guid))
    m_Nodes.Columns.Add("ProductID", GetType(String))
    m_Nodes.Columns.Add("LotNumber", GetType(String))
    m_Nodes.Columns.Add("Root", GetType(Boolean)).DefaultValue = False
    m_NodeView = New DataView(m_Nodes, "", "GUIDProduct, GUIDINVLotSerial", DataViewRowState.CurrentRows)

    ' One node per distinct GUIDProduct/GUIDINVLotSerial pair. Rows added to m_Nodes enter
    ' m_NodeView's index at once, so a repeated pair is found and skipped. ProductID and LotNumber
    ' come from the first row seen for each pair.
    For Each E As DataRowView In m_Edges.DefaultView
      If m_NodeView.Find(New Object() {E!GUIDProduct, E!GUIDINVLotSerial}) < 0 Then
        Dim R As DataRow = m_Nodes.NewRow
        R!GUIDProduct = E!GUIDProduct
        R!GUIDINVLotSerial = E!GUIDINVLotSerial
        R!ProductID = E!ProductID
        R!LotNumber = E!LotNumber
        m_Nodes.Rows.Add(R)
      End If
    Next

    ' Root stays Nothing when no detail row has the requested pair.
    m_Root = m_NodeView.FindRow(New Object() {GUIDProduct, GUIDINVLotSerial})
    If m_Root IsNot Nothing Then m_Root!Root = True
  End Sub

  ''' <summary>
  ''' An edge is a detail row with RecordType "AC". Forward, the edges are the node's own AC rows.
  ''' Backward, each of the node's AP rows names a document, and every AC row of that document is an
  ''' edge leading to this node.
  ''' </summary>
  Public Function Edges(Node As DataRow, Backward As Boolean) As DataRow() Implements ITrackTraceSource.Edges
    If Backward Then
      Dim Results As New List(Of DataRow)
      Dim DS() As DataRow = m_LotView.FindDataRows(New Object() {Node!GUIDProduct, Node!GUIDINVLotSerial, "AP"})
      For Each D As DataRow In DS
        Results.AddRange(m_DocView.FindDataRows(New Object() {D!DocID, "AC"}))
      Next
      Return Results.ToArray
    Else
      Return m_LotView.FindDataRows(New Object() {Node!GUIDProduct, Node!GUIDINVLotSerial, "AC"})
    End If
  End Function

  Public Function Node(Edge As DataRow, Backward As Boolean) As DataRow Implements ITrackTraceSource.Node
    If Backward Then
      ' Backward, the far node is the edge row's own product/lot.
      Return m_NodeView.FindRow(New Object() {Edge!GUIDProduct, Edge!GUIDINVLotSerial})
    Else
      ' Forward, the far node is the product/lot of the AP row with the same DocID; FindRow picks
      ' one such row.
      Dim R As DataRow = m_DocView.FindRow(New Object() {Edge!DocID, "AP"})
      Return m_NodeView.FindRow(New Object() {R!GUIDProduct, R!GUIDINVLotSerial})
    End If
  End Function

  ReadOnly Property Root As DataRow Implements ITrackTraceSource.Root
    Get
      Return m_Root
    End Get
  End Property

  Function NewNodeControl(Parent As TrackTraceGraph, Node As DataRow) As INodeControl Implements ITrackTraceSource.NewNodeControl
    Return New AssemblyNodeControl(Parent, Node)
  End Function

  Function NewEdgeControl(Parent As TrackTraceGraph, Edge As DataRow, FromNode As INodeControl, ToNode As INodeControl) As IEdgeControl Implements ITrackTraceSource.NewEdgeControl
    Return New EdgeControl(Edge, FromNode, ToNode)
  End Function

End Class

Public Class ProductComponentTrackTraceSource
  Implements ITrackTraceSource

  Private m_Root As DataRow
  Private m_Nodes As DataTable
  Private m_NodeView As DataView
  Private m_Edges As DataTable
  Private m_EdgeView As DataView
  Private m_EdgeForwardView As DataView
  Private m_EdgeBackView As DataView

  ''' <summary>
  ''' Loads the whole graph at construction; afterwards Edges and Node only read the in-memory
  ''' tables through sorted views.
  ''' </summary>
  Public Sub New(User As User, GUIDProduct As Guid)

    m_Nodes = New DataTable
    m_Nodes.Columns.Add("GUIDProduct", GetType(Guid))
    m_Nodes.Columns.Add("Root", GetType(Boolean)).DefaultValue = False
    m_Nodes.Columns.Add("ProductID", GetType(String))
    m_NodeView = New DataView(m_Nodes, "", "GUIDProduct", DataViewRowState.CurrentRows)

    m_Edges = New DataTable
    m_Edges.Columns.Add("GUIDProduct", GetType(Guid))
    m_Edges.Columns.Add("ComponentGUIDProduct", GetType(Guid))
    m_EdgeView = New DataView(m_Edges, "", "GUIDProduct, ComponentGUIDProduct", DataViewRowState.CurrentRows)
    m_EdgeForwardView = New DataView(m_Edges, "", "ComponentGUIDProduct", DataViewRowState.CurrentRows)
    m_EdgeBackView = New DataView(m_Edges, "", "GUIDProduct", DataViewRowState.CurrentRows)

    ' TrackTrace walks both directions in a single session. If the product has no component links
    ' at all, its own product row is loaded so the graph still has one node.
    Using MainSession As Session = User.OpenSession(15)
      TrackTrace(MainSession, GUIDProduct, True, True)
      If m_Nodes.Rows.Count = 0 Then
        Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDProduct, ProductID FROM tbProduct WHERE GUIDProduct = @GUIDProduct")
        Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = GUIDProduct
        CommitRow(MainSession.Connections.ReturnDataRow(Cmd, "tbProduct"))
      End If
    End Using

    ' Rows become Unchanged; the CurrentRows views still include them.
    m_Nodes.AcceptChanges()
    m_Edges.AcceptChanges()

    m_Root = m_NodeView.FindRow(GUIDProduct)
    If m_Root IsNot Nothing Then m_Root!Root = True
  End Sub

  ''' <summary>
  ''' With Backwards False the filter is on ComponentGUIDProduct and returns products that use the
  ''' given product. With True it is on GUIDProduct and returns the product's components. Each row
  ''' carries both IDs and both ProductIDs so CommitRow can create both nodes.
  ''' </summary>
  Private Function Query(Session As Session, GUIDProduct As Guid, Backwards As Boolean) As DataTable
    Dim Cmd As New SqlClient.SqlCommand("SELECT pc.GUIDProduct, pc.ComponentGUIDProduct, pr.ProductID, prc.ProductID AS ComponentProductID FROM tbProductComponent pc INNER JOIN tbProduct pr ON pr.GUIDProduct = pc.GUIDProduct INNER JOIN tbProduct prc ON prc.GUIDProduct = pc.ComponentGUIDProduct WHERE pc." & If(Backwards, "", "Component") & "GUIDProduct = @GUIDProduct")
    Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = GUIDProduct
    Return Session.Connections.ReturnDataTable(Cmd, "Result", False)
  End Function

  Private Function EdgeExists(GUIDProduct As Guid, ComponentGUIDProduct As Guid) As Boolean
    Return m_EdgeView.Find(New Object() {GUIDProduct, ComponentGUIDProduct}) >= 0
  End Function

  ''' <summary>
  ''' Bridges DataRow fields to the Guid overload; CType throws if a field does not hold a Guid.
  ''' </summary>
  Private Function EdgeExists(GUIDProduct As Object, ComponentGUIDProduct As Object) As Boolean
    Return EdgeExists(CType(GUIDProduct, Guid), CType(ComponentGUIDProduct, Guid))
  End Function

  Private Sub CommitRow(Row As DataRow)
    ' A Nothing row adds nothing.
    If Row Is Nothing Then Exit Sub
    Dim n As DataRow
    'Edge
    If Row.Table.Columns.Contains("ComponentGUIDProduct") Then
      ' Only rows from Query have ComponentGUIDProduct; the single product row loaded by the
      ' constructor adds just a node. There is no duplicate check here because callers test
      ' EdgeExists first.
      n = m_Edges.NewRow
      n!GUIDProduct = Row!GUIDProduct
      n!ComponentGUIDProduct = Row!ComponentGUIDProduct
      m_Edges.Rows.Add(n)
    End If
    'Child node
    If m_NodeView.Find(Row!GUIDProduct) < 0 Then
      n = m_Nodes.NewRow
      n!GUIDProduct = Row!GUIDProduct
      n!ProductID = Row!ProductID
      m_Nodes.Rows.Add(n)
    End If
    'Component node
    If Row.Table.Columns.Contains("ComponentGUIDProduct") Then
      ' The component's display ID comes from the ComponentProductID alias in Query.
      If m_NodeView.Find(Row!ComponentGUIDProduct) < 0 Then
        n = m_Nodes.NewRow
        n!GUIDProduct = Row!ComponentGUIDProduct
        n!ProductID = Row!ComponentProductID
        m_Nodes.Rows.Add(n)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Track climbs to products that use GUIDProduct and recurses with Track only. Trace descends
  ''' into components and recurses with Trace only, so each branch keeps one direction. Each edge is
  ''' committed before recursing, and EdgeExists skips it later, so a cycle or a shared component
  ''' ends the walk instead of looping. If A uses B and B uses C, starting at B tracks to A and
  ''' traces to C, but does not load A's other components.
  ''' </summary>
  Private Sub TrackTrace(Session As Session, GUIDProduct As Guid, Track As Boolean, Trace As Boolean)
    If Track Then
      For Each R As DataRow In Query(Session, GUIDProduct, False).Rows
        If Not EdgeExists(R!GUIDProduct, R!ComponentGUIDProduct) Then
          CommitRow(R)
          TrackTrace(Session, CType(R!GUIDProduct, Guid), True, False)
        End If
      Next
    End If
    If Trace Then
      For Each R As DataRow In Query(Session, GUIDProduct, True).Rows
        If Not EdgeExists(R!GUIDProduct, R!ComponentGUIDProduct) Then
          CommitRow(R)
          TrackTrace(Session, CType(R!ComponentGUIDProduct, Guid), False, True)
        End If
      Next
    End If
  End Sub

  Public Function Edges(Node As DataRow, Backward As Boolean) As DataRow() Implements ITrackTraceSource.Edges
    ' Backward returns edges where the node is the assembly (its components); forward returns
    ' edges where the node is the component (the products using it).
    Return If(Backward, m_EdgeBackView, m_EdgeForwardView).FindDataRows(Node!GUIDProduct)
  End Function

  Public Function NewEdgeControl(Parent As TrackTraceGraph, Edge As DataRow, FromNode As INodeControl, ToNode As INodeControl) As IEdgeControl Implements ITrackTraceSource.NewEdgeControl
    Return New EdgeControl(Edge, FromNode, ToNode)
  End Function

  Public Function NewNodeControl(Parent As TrackTraceGraph, Node As DataRow) As INodeControl Implements ITrackTraceSource.NewNodeControl
    Return New ProductComponentNodeControl(Parent, Node)
  End Function

  Public Function Node(Edge As DataRow, Backward As Boolean) As DataRow Implements ITrackTraceSource.Node
    ' Backward leads to the component end and forward to the assembly end, matching Edges.
    Return m_NodeView.FindRow(Edge(If(Backward, "ComponentGUIDProduct", "GUIDProduct")))
  End Function

  Public ReadOnly Property Root As DataRow Implements ITrackTraceSource.Root
    Get
      Return m_Root
    End Get
  End Property

End Class

End Namespace
