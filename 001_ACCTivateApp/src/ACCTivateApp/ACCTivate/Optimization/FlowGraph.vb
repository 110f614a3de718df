' Computes a maximum flow with the push-relabel method, discharging vertices in relabel-to-front
' order. Capacities come from a Weights function queried on demand, and the flow is written into
' the caller's Result matrix. CalculateMaximumFlow expects capacity in at most one direction
' between two vertices. The antiparallel variant splits each two-way pair with an extra vertex,
' runs CalculateMaximumFlow on the larger graph and maps the flow back.
Namespace ACCTivateApp.ACCTivate.Optimization
Public Class FlowGraph

	''' <summary>
	''' Result must be at least VertexCount by VertexCount. It serves as the working flow matrix and
	''' is zeroed before use.
	''' </summary>
	Public Shared Sub CalculateMaximumFlow(ByVal VertexCount As Integer, ByVal Weights As Func(Of Integer, Integer, Single), ByVal SourceVertex As Integer, ByVal SinkVertex As Integer, ByVal Result As Single(,))
		Dim Flow As Single(,) = Result
		Dim Heights(VertexCount - 1) As Integer
		Dim ExcessFlow(VertexCount - 1) As Single
		Dim Edges(VertexCount - 1) As List(Of Integer)
		Dim CurrentEdge(VertexCount - 1) As Integer

		' A GRAPH HAS A RESIDUAL CAPACITY BETWEEN TWO VERTICES.
		' THAT IS THE AMOUNT BY WHICH THE FLOW BETWEEN THOSE VERTICES CAN INCREASE
		Dim ResidualCapacity As Func(Of Integer, Integer, Single) =
			Function(ByVal I As Integer, ByVal J As Integer) As Single
				' Returns the forward capacity left, or else the flow already sent the other way,
				' which can be cancelled. When both directions have capacity, only the forward
				' rule applies.
				Dim C As Single = Weights(I, J)
				If C > 0 Then
					Return C - Flow(I, J)
				End If
				C = Flow(J, I)
				If C > 0 Then
					Return C
				End If
				Return 0
			End Function

		Dim Push As Action(Of Integer, Integer) =
			Sub(I As Integer, J As Integer)
				' Sends as much excess as the residual edge allows, either as forward flow or by
				' cancelling reverse flow, and moves that amount from I's excess to J's.
				Dim f As Single = Math.Min(ExcessFlow(I), ResidualCapacity(I, J))
				If Weights(I, J) > 0 Then
					Flow(I, J) += f
				Else
					Flow(J, I) -= f '                                       REDUCE FLOW IN REVERSE DIRECTION
				End If
				ExcessFlow(I) -= f
				ExcessFlow(J) += f
			End Sub

		Dim Lift As Action(Of Integer) =
			Sub(ByVal I As Integer)
				Dim MinHeight As Integer = Integer.MaxValue
				For n As Integer = 0 To Edges(I).Count - 1
					Dim J As Integer = Edges(I)(n)
					If ResidualCapacity(I, J) > 0 AndAlso Heights(J) < MinHeight Then
						MinHeight = Heights(J)
					End If
				Next
				If MinHeight = Integer.MaxValue Then
					MinHeight = VertexCount + 1
				End If
				Heights(I) = 1 + MinHeight
			End Sub

		Dim Discharge As Action(Of Integer) =
			Sub(I As Integer)
				' Pushes from the current-edge pointer along admissible edges, which have residual
				' capacity and lead exactly one height step down. When the list is exhausted, the
				' vertex is lifted and the scan restarts.
				Do While ExcessFlow(I) > 0
					Dim J As Integer = If(CurrentEdge(I) < Edges(I).Count, Edges(I)(CurrentEdge(I)), -1)
					If J < 0 Then

						' CURRENTEDGE >= EDGECOUNT
						Lift(I)
						CurrentEdge(I) = 0
					Else
						If ResidualCapacity(I, J) > 0 AndAlso Heights(I) = Heights(J) + 1 Then
							Push(I, J)
						Else
							CurrentEdge(I) += 1
						End If
					End If
				Loop
			End Sub

		For i = 0 To VertexCount - 1
			Heights(i) = 0
		Next
		' The source starts at height VertexCount, and every source edge is saturated, which gives
		' its neighbours their initial excess and the source a negative one.
		Heights(SourceVertex) = VertexCount

		For i = 0 To VertexCount - 1
			Edges(i) = New List(Of Integer)
		Next
		For i = 0 To VertexCount - 1
			For j As Integer = 0 To VertexCount - 1
				' Neighbour lists include vertices linked in either direction, because flow can be
				' pushed back along reverse edges.
				If Weights(i, j) > 0 OrElse Weights(j, i) > 0 Then
					Edges(i).Add(j)
				End If
			Next
		Next

		For i = 0 To VertexCount - 1
			For j As Integer = 0 To VertexCount - 1
				Flow(i, j) = 0
			Next
		Next
		For i = 0 To VertexCount - 1
			Flow(SourceVertex, i) = Weights(SourceVertex, i)
		Next
		For i = 0 To VertexCount - 1
			ExcessFlow(i) = 0
		Next
		For i = 0 To VertexCount - 1
			ExcessFlow(i) = Weights(SourceVertex, i)
			ExcessFlow(SourceVertex) -= Weights(SourceVertex, i)
		Next

		For i = 0 To VertexCount - 1
			CurrentEdge(i) = 0
		Next
		Dim Relabelled As Boolean = False
		Dim L As New List(Of Integer)
		' The source and the sink are never discharged.
		For i = 0 To VertexCount - 1
			If i <> SourceVertex AndAlso i <> SinkVertex Then
				L.Add(i)
			End If
		Next

		Dim ni As Integer = 0
		' A vertex whose height rose moves to the front, and the scan resumes just after it. For
		' example, with L = a, b, c and c lifted, L becomes c, a, b and a is visited next.
		Do While ni < L.Count
			Dim V As Integer = L(ni)
			Dim OldHeight As Integer = Heights(V)
			Discharge(V)
			If Heights(V) > OldHeight Then
				For i = ni To 1 Step -1
					L(i) = L(i - 1)
				Next
				L(0) = V
				ni = 0
			End If
			ni += 1
		Loop
	End Sub

	''' <summary>
	''' For each pair av &lt; bv with capacity both ways, the edge from bv to av is replaced by a
	''' path from bv through an extra vertex to av, both edges carrying Weights(bv, av). Pair n is
	''' stored as bv * VertexCount + av and gets vertex VertexCount + n; with 4 vertices, pair (3,
	''' 1) is stored as 13 and gets vertex 4.
	''' </summary>
	Public Shared Sub CalculateMaximumFlowFromGraphHavingAntiparallelEdges(ByVal VertexCount As Integer, ByVal Weights As Func(Of Integer, Integer, Single), ByVal SourceVertex As Integer, ByVal SinkVertex As Integer, ByVal Result As Single(,))
		Dim Antiparallels As New List(Of Integer)
		For bv = 1 To VertexCount - 1
			For av = 0 To bv - 1
				If Weights(bv, av) > 0 AndAlso Weights(av, bv) > 0 Then
					Dim AntiParallel As Integer = bv * VertexCount + av
					Antiparallels.Add(AntiParallel)
				End If
			Next
		Next
		Dim ResidualCapacity As Func(Of Integer, Integer, Single) =
			Function(ByVal I As Integer, ByVal J As Integer) As Single
				If I >= VertexCount OrElse J >= VertexCount Then
					If I >= VertexCount AndAlso J >= VertexCount Then
						Return 0
					End If
					If I >= VertexCount Then
						Dim AntiParallel As Integer = Antiparallels(I - VertexCount)
						Dim I2 As Integer = AntiParallel \ VertexCount
						Dim J2 As Integer = AntiParallel Mod VertexCount
						If J2 = J Then
							Return Weights(I2, J2)
						End If
					ElseIf J >= VertexCount Then
						Dim AntiParallel As Integer = Antiparallels(J - VertexCount)
						Dim I2 As Integer = AntiParallel \ VertexCount
						Dim J2 As Integer = AntiParallel Mod VertexCount
						If I2 = I Then
							Return Weights(I2, J2)
						End If
					End If
					Return 0
				Else
					' Drops the original edge from bv to av of each two-way pair, since that flow
					' now runs through the extra vertex.
					If I >= J AndAlso Weights(I, J) <> 0 AndAlso Weights(J, I) <> 0 Then
						Return 0
					End If
					Return Weights(I, J)
				End If
			End Function
		Dim ModifiedResult(VertexCount + Antiparallels.Count - 1, VertexCount + Antiparallels.Count - 1) As Single
		CalculateMaximumFlow(VertexCount + Antiparallels.Count, ResidualCapacity, SourceVertex, SinkVertex, ModifiedResult)
		For i = 0 To VertexCount - 1
			For j As Integer = 0 To VertexCount - 1
				Result(i, j) = ModifiedResult(i, j)
			Next
		Next
		' The removed edge's flow equals the flow into its extra vertex; for example, Result(3, 1)
		' takes ModifiedResult(3, 4).
		For n = 0 To Antiparallels.Count - 1
			Dim AntiParallel As Integer = Antiparallels(n)
			Dim I As Integer = AntiParallel \ VertexCount
			Dim J As Integer = AntiParallel Mod VertexCount
			Result(I, J) = ModifiedResult(I, VertexCount + n)
		Next
	End Sub

End Class
End Namespace
