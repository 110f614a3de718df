Imports System.Drawing

Namespace ACCTivateApp.ACCTivate
	'''<summary>Interface implemented by an object that can be drawn
	''' on a canvas.</summary>
	Public Interface ICanvasItem
		''' <summary>Drawing the item onto a graphics object.</summary>
		Sub Draw(Context As GraphicsContext)
		''' <summary>Returns the unscaled Bounds rectangle.</summary>
		Function GetBounds() As RectangleF
		''' <summary>Returns the unscaled Bounds rectangle to invalidate.</summary>
		Function GetInvalidationBounds() As RectangleF
		''' <summary>Numbers of points where the canvas item is grabbable.</summary>
		ReadOnly Property PointCount() As Integer
		''' <summary>Hit testing is performed to determine whether the canvas item
		''' is within the specified hit radius. In this case the canvas has
		''' to be radius x radius units in the model coordinate system. 
		''' The RadiusInDesignUnits is the hit radius parameter specified in
		''' screen units. Also the canvas may return additional hit testing 
		''' information in the HitTestResult object which can be useful for custom
		''' canvas items.</summary>
		Function HitTest(Point As PointF, RadiusInDesignUnits As Single, ByRef Distance As Single, ByRef Result As HitTestResult) As Boolean
	End Interface
End Namespace
