' A min-priority queue in which each node appears at most once. A SortedList maps each priority to
' the nodes that currently hold it, and a Dictionary maps each node back to its priority, so a
' node's priority can be changed or looked up directly. Both structures are changed together, and
' m_Count tracks the number of nodes queued.
Namespace ACCTivateApp.ACCTivate.Optimization
    Public Class PriorityQueue(Of T, T2)
        Private m_Count As Integer = 0
        Public SortedList As New SortedList(Of T, List(Of T2))
        Private InvertedList As New Dictionary(Of T2, T)

        ''' <summary>
        ''' Inserts the node, or moves it to the new priority if it is already queued, whether the
        ''' new priority is lower or higher. Empty priority buckets are removed, so
        ''' SortedList.Keys(0) is always a live minimum.
        ''' </summary>
        Public Sub Update(ByVal Priority As T, ByVal Node As T2)
            If InvertedList.ContainsKey(Node) Then
                Dim P As T = InvertedList(Node)
                'Remove it
                Dim L As List(Of T2) = SortedList(P)
                L.Remove(Node)
                If L.Count = 0 Then SortedList.Remove(P)
                InvertedList.Remove(Node)
                m_Count -= 1
            End If

            If Not SortedList.ContainsKey(Priority) Then SortedList.Add(Priority, New List(Of T2))
            SortedList(Priority).Add(Node)
            InvertedList.Add(Node, Priority)
            m_Count += 1
        End Sub

        ''' <summary>
        ''' Among nodes sharing the lowest priority, the one added last is returned first. On an
        ''' empty queue it returns the default pair, whose key and value are the types' defaults, so
        ''' callers check Count first.
        ''' </summary>
        Public Function RemoveMin() As KeyValuePair(Of T, T2)
            If SortedList.Count > 0 Then
                Dim Priority As T = SortedList.Keys(0)
                Dim Nodes As List(Of T2) = SortedList(Priority)
                Dim Node As T2 = Nodes(Nodes.Count - 1)
                Nodes.RemoveAt(Nodes.Count - 1)
                If Nodes.Count = 0 Then SortedList.Remove(Priority)
                InvertedList.Remove(Node)
                m_Count -= 1
                Return New KeyValuePair(Of T, T2)(Priority, Node)
            Else
                Return Nothing
            End If
        End Function

        Public Function Contains(ByVal Node As T2) As Boolean
            Return InvertedList.ContainsKey(Node)
        End Function

        ''' <summary>
        ''' Uses the Dictionary indexer, which throws KeyNotFoundException for a node that is not
        ''' queued; call Contains first.
        ''' </summary>
        Public Function Priority(ByVal Node As T2) As T
            Return InvertedList(Node)
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Count
            End Get
        End Property

        Public Sub Clear()
            SortedList.Clear()
            InvertedList.Clear()
            m_Count = 0
        End Sub
    End Class
End Namespace
