' Implements a Fibonacci min-heap keyed by T with a payload of type T2, comparing keys through
' IComparable(Of T). The roots, and the children of each node, live in circular doubly linked
' sibling rings, and m_Min points into the root ring at a smallest key. Add and
' DestructiveAddRange only splice nodes into the root ring. The tree building happens in
' Consolidate, which RemoveMinimum calls after it promotes the removed node's children to roots.
' DecreaseKey uses Cut, CascadingCut and the Marked flag to detach nodes whose keys fall below
' their parent's, so callers keep the Node returned by Add to pass to it later.
Option Strict On

Namespace ACCTivateApp.ACCTivate.Optimization
Public Class FibonacciHeap(Of T, T2)
	''' <summary>
	''' A heap entry. PrevSibling and NextSibling form a circular ring, and a lone node points to
	''' itself. Child points to any one node of its child ring, and Degree counts the children.
	''' </summary>
	Public Class Node
		Public Key As T
		Public Data As T2
		Public Child, Parent, PrevSibling, NextSibling As Node
		Public Marked As Boolean
		Public Degree As Integer

		Public Sub New(ByVal Key As T, ByVal Data As T2)
			Me.Key = Key
			Me.Data = Data
		End Sub

		''' <summary>
		''' Prints the key and then the whole sibling ring starting at this node, so this node's key
		''' appears twice at the front.
		''' </summary>
		Public Overrides Function ToString() As String
			Return Key.ToString() & ": " & SiblingsToString()
		End Function

		''' <summary>
		''' Returns an empty string when the ring is consistent and a message otherwise. The forward
		''' walk records nodes and catches a loop that never returns to this node. The backward walk
		''' must visit exactly the same nodes, and the final check confirms that the reverse order
		''' mirrors the forward order.
		''' </summary>
		Public Function ValidateSiblings() As String
			Dim ForwardList As New List(Of Node)
			Dim ReverseList As New List(Of Node)
			ForwardList.Add(Me)
			Dim nd As Node = NextSibling
			Do Until nd Is Me
				If nd.NextSibling.PrevSibling IsNot nd OrElse nd.PrevSibling.NextSibling IsNot nd Then
					Return "Next and Prev pointer mismatch in forward direction"
				End If
				If ForwardList.Contains(nd) Then Return "Forward list is shorter than expected"
				ForwardList.Add(nd)
				nd = nd.NextSibling
			Loop

			nd = PrevSibling
			Do Until nd Is Me
				If nd.NextSibling.PrevSibling IsNot nd OrElse nd.PrevSibling.NextSibling IsNot nd Then
					Return "Next and Prev pointer mismatch in reverse direction"
				End If
				If Not ForwardList.Contains(nd) Then Return "Forward and reverse lists have different values"
				If ReverseList.Contains(nd) Then Return "Reverse list is shorter than expected"
				ReverseList.Add(nd)
				nd = nd.PrevSibling
			Loop
			ReverseList.Add(Me)

			If ForwardList.Count <> ReverseList.Count Then Return "Forward and reverse lists are different in length"
			For i As Integer = 0 To ForwardList.Count - 1
				If ForwardList(i) IsNot ReverseList(ReverseList.Count - i - 1) Then
					Return "Forward and reverse lists have different values"
				End If
			Next
			Return ""
		End Function

		''' <summary>
		''' Renders the ring from this node as space-separated keys, with each child ring nested in
		''' parentheses by recursion. For example, root 3 with children 5 and 7, followed by root 4,
		''' gives "3 ( 5 7 ) 4". A broken ring returns the validation message instead.
		''' </summary>
		Public Function SiblingsToString() As String
			Dim ErrorString As String = ValidateSiblings()
			If ErrorString <> "" Then Return ErrorString
			Dim sb As New Text.StringBuilder
			Dim nd As Node = Me
			Do
				If sb.Length > 0 Then sb.Append(" ")
				sb.Append(nd.Key.ToString)
				If nd.Child IsNot Nothing Then
					sb.Append(" ( ")
					sb.Append(nd.Child.SiblingsToString)
					sb.Append(" )")
				End If
				nd = nd.NextSibling
			Loop Until nd Is Me
			Return sb.ToString
		End Function
	End Class

	''' <summary>
	''' Any node of minimum key in the root ring, or Nothing when the heap is empty; m_Count counts
	''' the nodes in all trees.
	''' </summary>
	Private m_Min As Node
	Private m_Count As Integer

	''' <summary>
	''' Splices the whole ring headed by ListToInsert between Prior and Prior's old next node. The
	''' ring's last node is reached through ListToInsert.PrevSibling, so that link is read before
	''' the final step repoints it at Prior.
	''' </summary>
	Private Shared Sub InsertListAfter(ByVal Prior As Node, ByVal ListToInsert As Node)
		Dim tmp As Node = Prior.NextSibling
		Prior.NextSibling.PrevSibling = ListToInsert.PrevSibling
		Prior.NextSibling = ListToInsert
		ListToInsert.PrevSibling.NextSibling = tmp
		ListToInsert.PrevSibling = Prior
	End Sub

	''' <summary>
	''' Links a detached node just before Node; when Node is a ring's head, this places the new node
	''' at the ring's end.
	''' </summary>
	Private Shared Sub InsertNodeBefore(ByVal Node As Node, ByVal NodeToInsert As Node)
		NodeToInsert.NextSibling = Node
		NodeToInsert.PrevSibling = Node.PrevSibling
		Node.PrevSibling.NextSibling = NodeToInsert
		Node.PrevSibling = NodeToInsert
	End Sub

	''' <summary>
	''' Casts to IComparable(Of T) on every comparison, so a T that does not implement it throws
	''' InvalidCastException here.
	''' </summary>
	Private Shared Function Compare(ByVal Value1 As T, ByVal Value2 As T) As Integer
		Return DirectCast(Value1, IComparable(Of T)).CompareTo(Value2)
	End Function

	''' <summary>
	''' Inserts a single root without restructuring. A key equal to the current minimum does not
	''' replace it, because the test is strict.
	''' </summary>
	Public Function Add(ByVal Key As T, ByVal Data As T2) As Node
		Dim n As New Node(Key, Data)
		If m_Min Is Nothing Then
			m_Min = n
			n.PrevSibling = n
			n.NextSibling = n
		Else
			InsertNodeBefore(m_Min, n)
			If Compare(Key, m_Min.Key) < 0 Then m_Min = n
		End If
		m_Count += 1
		Return n
	End Function

	''' <summary>
	''' Drops the heap's reference to its nodes; the nodes keep their links to one another.
	''' </summary>
	Public Sub Clear()
		m_Min = Nothing
		m_Count = 0
	End Sub

	''' <summary>
	''' Node is any node of another heap's root ring, or Nothing. The whole ring is spliced in after
	''' m_Min, and Count is added as given.
	''' </summary>
	Private Sub DestructiveAddRange(ByVal Node As Node, ByVal Count As Integer)
		If m_Min Is Nothing Then
			m_Min = Node
		ElseIf Node IsNot Nothing Then
			InsertListAfter(m_Min, Node)
			If Compare(Node.Key, m_Min.Key) < 0 Then m_Min = Node
		End If
		m_Count += Count
	End Sub

	''' <summary>
	''' Takes over every node of Heap and empties it, so the two heaps do not share nodes.
	''' </summary>
	Public Sub DestructiveAddRange(ByVal Heap As FibonacciHeap(Of T, T2))
		DestructiveAddRange(Heap.m_Min, Heap.m_Count)
		Heap.Clear()
	End Sub

	''' <summary>
	''' Changing Key on this node directly bypasses the heap order; DecreaseKey is the way to lower
	''' it.
	''' </summary>
	Public Overloads ReadOnly Property Minimum() As Node
		Get
			Return m_Min
		End Get
	End Property

	Public ReadOnly Property Count() As Integer
		Get
			Return m_Count
		End Get
	End Property

	''' <summary>
	''' Merges roots of equal degree until each degree occurs once. A(d) holds the root last seen
	''' with degree d. When the walk reaches a root whose slot already holds that same root, the
	''' walk has gone all the way round. The winner keeps the current position in the ring, so the
	''' walk continues undisturbed.
	''' </summary>
	Private Sub Consolidate()
		Dim A As New List(Of Node)
		If m_Min Is Nothing Then Return

		Dim Start As Node = m_Min
		Do
			Do While A.Count <= Start.Degree
				A.Add(Nothing)
			Loop
			Dim B As Node = A(Start.Degree)
			If B Is Start Then Exit Do
			If B Is Nothing Then
				A(Start.Degree) = Start
				Start = Start.NextSibling
			Else
				A(Start.Degree) = Nothing
				' Swaps so that Start is the loser with the larger key and B is the winner; on a
				' tie, the node already stored in A wins.
				If Compare(Start.Key, B.Key) < 0 Then
					Dim tmp As Node = B
					B = Start
					Start = tmp
				Else
					' B moves into the position being visited, so the walk goes on from there.
					B.PrevSibling.NextSibling = B.NextSibling
					B.NextSibling.PrevSibling = B.PrevSibling
					InsertNodeBefore(Start, B)
				End If
				' Unlinks the loser from the root ring before MakeChild places it under the
				' winner.
				Start.PrevSibling.NextSibling = Start.NextSibling
				Start.NextSibling.PrevSibling = Start.PrevSibling
				Start.PrevSibling = Start
				Start.NextSibling = Start
				MakeChild(B, Start)
				' The winner is examined again at its new degree.
				Start = B
			End If
		Loop

		' Recomputes m_Min by scanning the remaining roots, since RemoveMinimum leaves it on an
		' arbitrary root.
		Dim FirstNode As Node = Start
		m_Min = Start
		Start = Start.NextSibling
		Do Until Start Is FirstNode
			If Compare(Start.Key, m_Min.Key) < 0 Then m_Min = Start
			Start = Start.NextSibling
		Loop
	End Sub

	''' <summary>
	''' Makes Child, already unlinked from its ring, the last child of Root and clears its mark.
	''' </summary>
	Private Sub MakeChild(ByVal Root As Node, ByVal Child As Node)
		Child.Parent = Root
		Root.Degree += 1
		If Root.Child Is Nothing Then
			Root.Child = Child
			Child.PrevSibling = Child
			Child.NextSibling = Child
		Else
			InsertNodeBefore(Root.Child, Child)
		End If
		Child.Marked = False
	End Sub

	''' <summary>
	''' Returns Nothing on an empty heap. Otherwise the minimum's children become roots with Parent
	''' cleared, the minimum is unlinked and left as a one-node ring, and Consolidate rebuilds the
	''' trees.
	''' </summary>
	Public Function RemoveMinimum() As Node
		If m_Min Is Nothing Then
			Return Nothing
		Else
			Dim RemovedNode As Node = m_Min
			If RemovedNode.Child IsNot Nothing Then
				Dim ChildList As Node = RemovedNode.Child
				Dim Child As Node = ChildList
				Do
					' Saves the next child first, because InsertNodeBefore relinks the current
					' one. The loop ends on returning to RemovedNode.Child, which is the first
					' child moved.
					Dim NextChild As Node = Child.NextSibling
					Child.Parent = Nothing
					InsertNodeBefore(m_Min, Child)
					Child = NextChild
				Loop Until Child Is RemovedNode.Child
			End If

			' A lone root with no children means the heap becomes empty. Otherwise m_Min
			' temporarily points at another root for Consolidate to start from.
			If m_Min.NextSibling Is m_Min Then
				m_Min = Nothing
			Else
				m_Min = RemovedNode.NextSibling
				RemovedNode.PrevSibling.NextSibling = RemovedNode.NextSibling
				RemovedNode.NextSibling.PrevSibling = RemovedNode.PrevSibling
				RemovedNode.PrevSibling = RemovedNode
				RemovedNode.NextSibling = RemovedNode
				Consolidate()
			End If
			m_Count -= 1
			Return RemovedNode
		End If
	End Function

	''' <summary>
	''' Ignores a key that is not smaller. Node must belong to this heap, so m_Min is set. A node
	''' whose key drops below its parent's is cut to the root ring and its ancestors are cut in
	''' cascade; a root only needs the minimum check.
	''' </summary>
	Public Sub DecreaseKey(ByVal Node As Node, ByVal Key As T)
		If Compare(Key, Node.Key) >= 0 Then Return
		Node.Key = Key
		Dim P As Node = Node.Parent
		If P IsNot Nothing AndAlso Compare(Node.Key, P.Key) < 0 Then
			Cut(Node)
			CascadingCut(P)
		End If
		If Compare(Node.Key, m_Min.Key) < 0 Then m_Min = Node
	End Sub

	''' <summary>
	''' Detaches Node from its parent's child ring and adds it to the root ring unmarked. If the
	''' parent's Child pointer was Node, that pointer moves to the next sibling, or to Nothing when
	''' Node was the only child.
	''' </summary>
	Private Sub Cut(ByVal Node As Node)
		Dim P As Node = Node.Parent
		P.Degree -= 1
		If P.Child Is Node Then
			If P.Child.NextSibling Is P.Child Then
				P.Child = Nothing
			Else
				P.Child = P.Child.NextSibling
			End If
		End If
		Node.Parent = Nothing
		Node.Marked = False
		Node.PrevSibling.NextSibling = Node.NextSibling
		Node.NextSibling.PrevSibling = Node.PrevSibling
		If m_Min Is Nothing Then
			m_Min = Node
			Node.PrevSibling = Node
			Node.NextSibling = Node
		Else
			InsertNodeBefore(m_Min, Node)
			If Compare(Node.Key, m_Min.Key) < 0 Then m_Min = Node
		End If
	End Sub

	''' <summary>
	''' Walks up from a cut node's parent. An unmarked non-root is marked and the walk stops; a
	''' marked one is also cut and the walk moves to its parent. Roots end the walk and are not
	''' marked here.
	''' </summary>
	Private Sub CascadingCut(ByVal Node As Node)
		Do While Node.Parent IsNot Nothing
			If Not Node.Marked Then
				Node.Marked = True
				Exit Do
			End If
			Dim Parent As Node = Node.Parent
			Cut(Node)
			Node = Parent
		Loop
	End Sub

End Class
End Namespace
