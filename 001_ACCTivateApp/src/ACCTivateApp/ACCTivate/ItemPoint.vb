' Pairs a canvas item with one of its point indexes and keeps that point's position at creation,
' so moves can be applied as offsets from it.
Imports System.Drawing

Namespace ACCTivateApp.ACCTivate
	Public Class ItemPoint
		Public Item As CanvasItem
		Public PointIndex As Integer
		Public OriginalPoint As PointF

		Public Sub New(Item As CanvasItem, PointIndex As Integer)
			Me.Item = Item
			Me.PointIndex = PointIndex
			' A negative index stores an empty original point and does not read the item.
			OriginalPoint = If(PointIndex >= 0, Item.Point(PointIndex), PointF.Empty)
		End Sub

		Public Property Point As PointF
			Get
				Return Item.Point(PointIndex)
			End Get
			Set(Value As PointF)
				Item.Point(PointIndex) = Value
			End Set
		End Property

	End Class
End Namespace
