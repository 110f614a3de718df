' Read-only line segment defined by two floating-point points.
Imports System.Drawing

Namespace ACCTivateApp.ACCTivate
	Public Interface ILineF
		ReadOnly Property Point1() As PointF
		ReadOnly Property Point2() As PointF
	End Interface
End Namespace
