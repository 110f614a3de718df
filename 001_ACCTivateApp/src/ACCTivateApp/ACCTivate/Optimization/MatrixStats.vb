' Holds swap and pivot counters, together with pivot index buffers sized from a jagged matrix.
Option Strict On
Namespace ACCTivateApp.ACCTivate.Optimization
Public Class MatrixStats
	Public Rows As Integer = 0
	Public Columns As Integer = 0
	Public Swaps As Integer = 0
	Public Pivots As Integer = 0
	Public PivotRow() As Integer
	Public PivotCol() As Integer

	Public Sub Clear(ByVal Matrix As Single()())
		Swaps = 0
		Pivots = 0
		Rows = UBound(Matrix) + 1
		Columns = UBound(Matrix(0)) + 1

		' The buffers grow to fit but never shrink, so they may be longer than Rows or Columns;
		' Matrix needs at least one row.
		If PivotRow Is Nothing OrElse UBound(PivotRow) < UBound(Matrix(0)) Then
			ReDim PivotRow(UBound(Matrix(0)))
		End If
		If PivotCol Is Nothing OrElse UBound(PivotCol) < UBound(Matrix) Then
			ReDim PivotCol(UBound(Matrix))
		End If
	End Sub
End Class
End Namespace
