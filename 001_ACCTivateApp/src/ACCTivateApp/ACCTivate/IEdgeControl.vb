' Contracts for drawing a track-and-trace graph from DataRows. The source supplies a root row and,
' given a node or edge row, its edges or the linked node in either direction through the Backward
' flag. It also creates the node and edge controls that a TrackTraceGraph positions and draws.
' Each edge control keeps references to the two node controls it joins.
Imports System.Data
Imports System.Drawing

Namespace ACCTivateApp.ACCTivate
    Public Interface IEdgeControl
        ReadOnly Property Edge() As DataRow
        ReadOnly Property FromControl() As INodeControl
        ReadOnly Property ToControl() As INodeControl
        Sub Draw(G As Graphics)
    End Interface

    Public Interface INodeControl
        ReadOnly Property NodeRow() As DataRow
        ReadOnly Property Size() As Size
        ReadOnly Property DisplayRectangle() As Rectangle
        Property Location() As Point
        Sub Draw(G As Graphics)
    End Interface

    Public Interface ITrackTraceSource
        ReadOnly Property Root() As DataRow
        Function Edges(Node As DataRow, Backward As Boolean) As DataRow()
        Function Node(Edge As DataRow, Backward As Boolean) As DataRow
        Function NewNodeControl(Parent As TrackTraceGraph, Node As DataRow) As INodeControl
        Function NewEdgeControl(Parent As TrackTraceGraph, Edge As DataRow, FromNode As INodeControl, ToNode As INodeControl) As IEdgeControl
    End Interface
End Namespace
