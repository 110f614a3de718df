' Builds a prefix tree of transactions whose items are ordered by their position in a fixed value
' list, counts how many transactions contain an item set, and mines ranked association rules from
' it. AddTransaction filters and sorts each transaction, then follows or extends one root-to-leaf
' path and raises its counts. NodesByValue lets GetCount start at the deepest item's nodes and
' climb toward the roots. GenerateAssociations visits nodes children-first, forms candidate groups
' per branch with ChooseFromRequiredAndOptional, splits them into Left and Right, and keeps the
' best Interest scores in a priority queue.
Imports ACCTivateApp.ACCTivate.Optimization

Namespace ACCTivateApp.ACCTivate.DataMining

    Public Class FPGrowthTree(Of T)

#Region " Nested Classes "

        ''' <summary>
        ''' Shared between a caller and TraverseBottomUp: the caller may set Cancelled from outside,
        ''' the traversal raises ProcessedNodeCount once per visited node and sets Finished when it
        ''' returns, whether or not it was cancelled.
        ''' </summary>
        Public Class ProcessControl
            Private m_Cancelled As Boolean
            Public Sub Cancel()
                m_Cancelled = True
            End Sub
            Friend Sub Finish()
                m_Finished = True
            End Sub
            Public ReadOnly Property Cancelled As Boolean
                Get
                    Return m_Cancelled
                End Get
            End Property
            Private m_Finished As Boolean
            Public ReadOnly Property Finished As Boolean
                Get
                    Return m_Finished
                End Get
            End Property
            Private m_ProcessedNodeCount As Integer
            Public ReadOnly Property ProcessedNodeCount As Integer
                Get
                    Return m_ProcessedNodeCount
                End Get
            End Property
            Friend Sub IncrementProcessedNodeCount()
                m_ProcessedNodeCount += 1
            End Sub
        End Class

        ''' <summary>
        ''' For nodes built by AddTransaction, Count is the number of transactions whose sorted path
        ''' passes through the node, so it never exceeds its parent's Count.
        ''' </summary>
        Public Class Node
            Public Parent As Node
            Public Value As T
            Public Count As Integer
            Public Children As New NodeList
            ''' <summary>
            ''' Returns the node's own value first, then each ancestor's up to the root, so the list
            ''' runs in descending ValueToIndex order; for path a -&gt; b -&gt; c, calling it on c
            ''' gives [c, b, a].
            ''' </summary>
            Public Function GetSet() As List(Of T)
                Dim R As New List(Of T)
                Dim Node As Node = Me
                While Node IsNot Nothing
                    R.Add(Node.Value)
                    Node = Node.Parent
                End While
                Return R
            End Function
        End Class

        ''' <summary>
        ''' Child list holding at most one node per value: Add ignores a node whose value is already
        ''' present, and enumeration follows insertion order.
        ''' </summary>
        Public Class NodeList
            Implements IEnumerable(Of Node)

            Private m_List As New List(Of Node)
            ''' <summary>
            ''' Maps each value to its position in m_List so Find and Contains need no scan; IndexOf
            ''' gives -1 for an absent value.
            ''' </summary>
            Private m_ValueToIndex As New Dictionary(Of T, Integer)

            Public Sub Add(Node As Node)
                If Not m_ValueToIndex.ContainsKey(Node.Value) Then
                    m_List.Add(Node)
                    m_ValueToIndex.Add(Node.Value, m_List.Count - 1)
                End If
            End Sub
            Public Function IndexOf(Value As T) As Integer
                If m_ValueToIndex.ContainsKey(Value) Then
                    Return m_ValueToIndex(Value)
                Else
                    Return -1
                End If
            End Function
            Public Function Find(Value As T) As Node
                Dim Index As Integer = IndexOf(Value)
                Return If(Index < 0, Nothing, m_List(Index))
            End Function
            Public Function Contains(Value As T) As Boolean
                Return IndexOf(Value) >= 0
            End Function

            Public Function GetEnumerator() As IEnumerator(Of Node) Implements IEnumerable(Of Node).GetEnumerator
                Return m_List.GetEnumerator
            End Function
            Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
                Return m_List.GetEnumerator
            End Function
        End Class

        ''' <summary>
        ''' One rule Left -&gt; Right over the group Both. CountLeft and CountRight come from
        ''' Parent's GetCount while CountBoth is passed in, so Parent may be another tree than the
        ''' one that found the group. Sample numbers below: TransactionCount 10, CountLeft 4,
        ''' CountRight 5, CountBoth 3.
        ''' </summary>
        Public Class Association
            Implements IComparable(Of Association), IComparable

            Public Parent As FPGrowthTree(Of T)
            Public Both As New List(Of T)
            Public Left As New List(Of T)
            Public Right As New List(Of T)
            Public CountLeft As Integer
            Public CountRight As Integer
            Public CountBoth As Integer

            ''' <summary>
            ''' Keeps the given lists by reference, so a caller that reuses them afterwards changes
            ''' this object too; InitClone copies instead.
            ''' </summary>
            Public Sub Init(Parent As FPGrowthTree(Of T), Both As List(Of T), Left As List(Of T), Right As List(Of T), BothCount As Integer)
                Me.Parent = Parent
                Me.Both = Both
                Me.Left = Left
                Me.Right = Right
                CountLeft = Parent.GetCount(Left)
                CountRight = Parent.GetCount(Right)
                CountBoth = BothCount
            End Sub

            ''' <summary>
            ''' Copies the list contents into this object's own lists, so the result survives later
            ''' reuse of Value's lists; Both and the counts are carried over but play no part in
            ''' CompareTo, Equals or GetHashCode.
            ''' </summary>
            Public Sub InitClone(Value As Association)
                Parent = Value.Parent
                Both.Clear()
                Both.AddRange(Value.Both)
                Left.Clear()
                Left.AddRange(Value.Left)
                Right.Clear()
                Right.AddRange(Value.Right)
                CountLeft = Value.CountLeft
                CountRight = Value.CountRight
                CountBoth = Value.CountBoth
            End Sub

            ''' <summary>
            ''' Share of Left transactions that also hold Right: 3 / 4 = 0.75. Integer operands of /
            ''' are converted to Double, so a zero CountLeft gives NaN or infinity rather than an
            ''' exception.
            ''' </summary>
            Public ReadOnly Property Confidence As Double
                Get
                    Return CountBoth / CountLeft
                End Get
            End Property

            ''' <summary>
            ''' 3 / 10 = 0.3 with the sample counts; SupportLeft and SupportRight below give 0.4 and
            ''' 0.5.
            ''' </summary>
            Public ReadOnly Property Support As Double
                Get
                    Return CountBoth / Parent.TransactionCount
                End Get
            End Property

            Public ReadOnly Property SupportLeft As Double
                Get
                    Return CountLeft / Parent.TransactionCount
                End Get
            End Property

            Public ReadOnly Property SupportRight As Double
                Get
                    Return CountRight / Parent.TransactionCount
                End Get
            End Property

            ''' <summary>
            ''' Share of Right transactions that also hold Left: 3 / 5 = 0.6.
            ''' </summary>
            Public ReadOnly Property Completeness As Double
                Get
                    Return CountBoth / CountRight
                End Get
            End Property

            ''' <summary>
            ''' Equals CountBoth * TransactionCount / (CountLeft * CountRight): 3 / (4 * 0.5) = 1.5;
            ''' above 1 means Left and Right occur together more often than independence predicts.
            ''' </summary>
            Public ReadOnly Property Lift As Double
                Get
                    Return CountBoth / (CountLeft * SupportRight)
                End Get
            End Property

            ''' <summary>
            ''' Joint support beyond what independence predicts: 0.3 - 0.4 * 0.5 = 0.1.
            ''' </summary>
            Public ReadOnly Property Leverage As Double
                Get
                    Return Support - (SupportLeft * SupportRight)
                End Get
            End Property

            ''' <summary>
            ''' CountLeft - CountBoth counts transactions with Left but not Right, and
            ''' TransactionCount - CountRight those without Right, so this is 1 minus how often Left
            ''' appears where Right is absent: 1 - 1 / 5 = 0.8. The denominator is zero when Right
            ''' is in every transaction.
            ''' </summary>
            Public ReadOnly Property Discriminability As Double
                Get
                    Return 1 - ((CountLeft - CountBoth) / (Parent.TransactionCount - CountRight))
                End Get
            End Property

            ''' <summary>
            ''' Observed joint count minus the count expected under independence: 3 - 4 * 5 / 10 =
            ''' 1.
            ''' </summary>
            Public ReadOnly Property RuleInterestingness As Double
                Get
                    Return CountBoth - ((CountLeft * CountRight) / Parent.TransactionCount)
                End Get
            End Property

            ''' <summary>
            ''' Orders by Left size, then Right size, then item by item through Left and then Right.
            ''' The comparison is positional, so the same items in another order compare unequal;
            ''' GenerateAssociations sorts Left and Right before storing a rule so that equal rules
            ''' match. Both and the counts are ignored.
            ''' </summary>
            Public Function CompareTo(Other As Association) As Integer Implements IComparable(Of Association).CompareTo

                ' The shorter the left list the "better".  Shorter indicates that it is easier to know what people want with less information.
                Dim CompareVal As Integer
                If Left.Count <> Other.Left.Count Then
                    Return Left.Count.CompareTo(Other.Left.Count)
                ElseIf Right.Count <> Other.Right.Count Then
                    Return Right.Count.CompareTo(Other.Right.Count)
                Else
                    For I As Integer = 0 To Left.Count - 1
                        CompareVal = CompareTo(Left(I), Other.Left(I))
                        If CompareVal <> 0 Then Return CompareVal
                    Next
                    For I As Integer = 0 To Right.Count - 1
                        CompareVal = CompareTo(Right(I), Other.Right(I))
                        If CompareVal <> 0 Then Return CompareVal
                    Next
                    Return 0
                End If

            End Function

            ''' <summary>
            ''' T must implement the non-generic IComparable; otherwise the CType casts throw
            ''' InvalidCastException.
            ''' </summary>
            Private Shared Function CompareTo(Value1 As T, Value2 As T) As Integer
                Dim Interface1 As IComparable = CType(Value1, IComparable)
                Dim Interface2 As IComparable = CType(Value2, IComparable)
                Return Interface1.CompareTo(Interface2)
            End Function

            Public Function CompareTo(OtherObj As Object) As Integer Implements IComparable.CompareTo
                Dim Other As Association = CType(OtherObj, Association)
                Return CompareTo(Other)
            End Function

            ''' <summary>
            ''' XOR of the hashes of every Left and Right item plus Left's size; it ignores item
            ''' order, so rules equal under CompareTo always hash alike.
            ''' </summary>
            Public Overrides Function GetHashCode() As Integer
                If Me Is Nothing Then Return 0
                Dim Hash As Integer = 0
                For I As Integer = 0 To Left.Count - 1
                    Hash = Hash Xor Left.Item(I).GetHashCode
                Next
                For I As Integer = 0 To Right.Count - 1
                    Hash = Hash Xor Right.Item(I).GetHashCode
                Next
                Hash = Hash Xor Left.Count.GetHashCode
                Return Hash
            End Function

            ''' <summary>
            ''' Equality means CompareTo gives 0, so it follows the same positional rule.
            ''' </summary>
            Public Overrides Function Equals(Obj As Object) As Boolean
                Return Me.CompareTo(Obj) = 0
            End Function

        End Class

        ''' <summary>
        ''' Steps through K-item selections that take some items from the first list (RequiredList)
        ''' and the rest from the second (OptionalList), with at least one from the first list when
        ''' K is 1 or more. The first chooser starts at the smallest size that lets the second list
        ''' fill the remainder and grows by one each time it runs out, up to K.
        ''' </summary>
        Public Class ChooseFromRequiredAndOptional

            Private m_RequiredList As List(Of T)
            Private m_OptionalList As List(Of T)

            Private m_Chooser1 As Chooser(Of T)
            Private m_Chooser2 As Chooser(Of T)
            Private m_K As Integer

            Public Sub New(RequiredList As List(Of T), OptionalList As List(Of T), K As Integer)
                m_RequiredList = RequiredList
                m_OptionalList = OptionalList
                m_K = K
                ' Example: first list [x, y], second [p], K = 2: Chooser2K = min(1, 1) = 1 and
                ' Chooser1K = max(0, 2 - 1) = 1, so one item comes from each list before the first
                ' chooser grows to 2.
                Dim Chooser2K As Integer = Math.Min(m_OptionalList.Count, m_K - 1)
                Dim Chooser1K As Integer = Math.Max(0, K - Chooser2K)
                m_Chooser1 = New Chooser(Of T)(m_RequiredList.ToArray, Chooser1K)
                ' The second chooser starts empty, so the first ComputeNext starts the first one,
                ' which ends it when the first list holds fewer items, and only then the second.
                m_Chooser2 = New Chooser(Of T)(m_OptionalList.ToArray, 0)
            End Sub

            Public ReadOnly Property K As Integer
                Get
                    Return m_K
                End Get
            End Property

            ''' <summary>
            ''' Advances to the next selection and returns False when none remain. The second
            ''' chooser steps first; when it runs out, the first steps or is rebuilt one item
            ''' larger, and the second is rebuilt for the remaining K - m_Chooser1.K items and
            ''' started again. Stops once the first chooser cannot grow past K or cannot start at
            ''' its new size.
            ''' </summary>
            Public Function ComputeNext() As Boolean
                Dim Ok As Boolean
                If m_Chooser2.K <> 0 Then Ok = m_Chooser2.ComputeNext()
                If Not Ok Then
                    Ok = m_Chooser1.ComputeNext()
                    If Not Ok Then
                        If m_Chooser1.K >= m_K Then
                            Return False
                        Else
                            m_Chooser1 = New Chooser(Of T)(m_RequiredList.ToArray, m_Chooser1.K + 1)
                            Ok = m_Chooser1.ComputeNext()
                            If Not Ok Then Return False
                        End If
                    End If
                    m_Chooser2 = New Chooser(Of T)(m_OptionalList.ToArray, m_K - m_Chooser1.K)
                    If m_Chooser2.K = 0 Then
                        Return True
                    Else
                        Return m_Chooser2.ComputeNext
                    End If
                Else
                    Return True
                End If
            End Function

            ''' <summary>
            ''' Index runs 0 to K - 1: the first m_Chooser1.K positions read the first chooser's
            ''' current items and the rest the second's; meaningful only after ComputeNext returned
            ''' True.
            ''' </summary>
            Default Public ReadOnly Property Item(Index As Integer) As T
                Get
                    If Index < m_Chooser1.K Then
                        Return m_Chooser1(Index)
                    Else
                        Return m_Chooser2(Index - m_Chooser1.K)
                    End If
                End Get
            End Property

        End Class

#End Region

#Region " Implementation "

        ''' <summary>
        ''' Top-level nodes, one per distinct first item of a filtered, sorted transaction.
        ''' </summary>
        Public Roots As New NodeList
        ''' <summary>
        ''' Every node ever created for each value, across all branches; GetCount starts its climbs
        ''' from these lists.
        ''' </summary>
        Public NodesByValue As New Dictionary(Of T, List(Of Node))
        ''' <summary>
        ''' A value's position here is its index in ValueToIndex; lower positions sit nearer the
        ''' roots, and values absent here are dropped from every transaction and query.
        ''' </summary>
        Public SortedValues As New List(Of T)
        Public ValueToIndex As New Dictionary(Of T, Integer)
        ''' <summary>
        ''' Counts only transactions that kept at least one known value; AddTransactionCombinations
        ''' adds one per selection.
        ''' </summary>
        Public TransactionCount As Integer
        Public NodeCount As Integer

        ''' <summary>
        ''' Keeps the given list itself rather than a copy; Dictionary.Add throws ArgumentException
        ''' if a value appears twice.
        ''' </summary>
        Public Sub New(SortedValues As List(Of T))
            Me.SortedValues = SortedValues
            For I As Integer = 0 To SortedValues.Count - 1
                ValueToIndex.Add(SortedValues(I), I)
            Next
        End Sub

        Public Sub New(SortedValues As T())
            Me.New(ToList(SortedValues))
        End Sub

        Private Shared Function ToList(Values As T()) As List(Of T)
            Dim List As New List(Of T)
            List.AddRange(Values)
            Return List
        End Function

        ''' <summary>
        ''' Gives -1 for an unknown value; SortValues filters unknown values before sorting, so its
        ''' comparisons never see -1.
        ''' </summary>
        Private Function ToIndex(Value As T) As Integer
            If ValueToIndex.ContainsKey(Value) Then
                Return ValueToIndex(Value)
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Keeps only values present in ValueToIndex and sorts them by that index, ascending for
        ''' root-to-leaf order or descending for leaf-to-root climbs. When Destination and Values
        ''' are the same list it compacts in place: J is the next write slot and advances only past
        ''' a known value, so unknown ones are overwritten and the tail cut off; [b, z, a] with z
        ''' unknown becomes [b, a], then [a, b].
        ''' </summary>
        Private Sub SortValues(Destination As List(Of T), Values As List(Of T), Descending As Boolean)
            If Destination IsNot Values Then
                Destination.Clear()
                For Each Itm As T In Values
                    If ValueToIndex.ContainsKey(Itm) Then Destination.Add(Itm)
                Next
            Else
                Dim J As Integer = 0
                For I As Integer = 0 To Values.Count - 1
                    Values(J) = Values(I)
                    If ValueToIndex.ContainsKey(Values(J)) Then J += 1
                Next
                Values.RemoveRange(J, Values.Count - J)
            End If
            If Descending Then
                Destination.Sort(Function(X, Y) ToIndex(Y).CompareTo(ToIndex(X)))
            Else
                Destination.Sort(Function(X, Y) ToIndex(X).CompareTo(ToIndex(Y)))
            End If
        End Sub

        ''' <summary>
        ''' Follows or creates one child per sorted value starting at Roots and adds 1 to every node
        ''' on the path. A transaction with no known value is ignored and not counted. With
        ''' SortedValues [a, b, c], adding {c, a} then {a, b} gives a(2) with children c(1) and
        ''' b(1).
        ''' </summary>
        Public Sub AddTransaction(Values As List(Of T))
            Dim Parent As Node = Nothing
            Dim LocalValues As New List(Of T)
            SortValues(LocalValues, Values, False)
            If LocalValues.Count = 0 Then Exit Sub
            Dim Nodes As NodeList
            TransactionCount += 1
            Nodes = Roots
            For Each Value As T In LocalValues
                Dim Node As Node = Nodes.Find(Value)
                If Node Is Nothing Then
                    Node = New Node() With {.Parent = Parent, .Value = Value}
                    Nodes.Add(Node)
                    If Not NodesByValue.ContainsKey(Value) Then
                        NodesByValue.Add(Value, New List(Of Node))
                    End If
                    NodesByValue(Value).Add(Node)
                    NodeCount += 1
                End If
                Node.Count += 1
                Nodes = Node.Children
                Parent = Node
            Next
        End Sub

        ''' <summary>
        ''' When more than MaxK known values remain, each MaxK-item selection the Chooser steps
        ''' through is added as its own transaction, each raising TransactionCount; 4 known values
        ''' with MaxK 2 become 2-item transactions. Otherwise the original list goes to
        ''' AddTransaction, which filters it again.
        ''' </summary>
        Public Sub AddTransactionCombinations(Values As List(Of T), MaxK As Integer)
            Dim LocalValues As New List(Of T)
            SortValues(LocalValues, Values, False)
            If LocalValues.Count <= MaxK Then
                AddTransaction(Values)
            Else
                Dim Chooser As New Chooser(Of T)(LocalValues.ToArray, MaxK)
                Dim SubValues As New List(Of T)
                While Chooser.ComputeNext
                    SubValues.Clear()
                    For J As Integer = 0 To MaxK - 1
                        SubValues.Add(Chooser(J))
                    Next
                    AddTransaction(SubValues)
                End While
            End If
        End Sub

        Public Sub AddTransaction(Values As T())
            AddTransaction(ToList(Values))
        End Sub

        ''' <summary>
        ''' Counts added transactions containing every known value in Values. Values are sorted
        ''' descending so the first lies deepest on any path; from each node holding it, the climb
        ''' matches the remaining values in order, passes nodes of higher index, and stops once a
        ''' node's index drops below the value sought, since ancestors only get lower. Each fully
        ''' matched node adds its Count: transactions {a, b, c}, {a, c}, {b, c} give 2 for {a, c}.
        ''' </summary>
        Public Function GetCount(Values As List(Of T)) As Integer
            Dim C As Integer = 0
            Dim LocalValues As New List(Of T)
            SortValues(LocalValues, Values, True)
            ' Empty or all-unknown input, or a deepest value with no nodes, counts 0.
            If LocalValues.Count = 0 OrElse Not NodesByValue.ContainsKey(LocalValues(0)) Then Return 0
            For Each Leaf As Node In NodesByValue(LocalValues(0))
                Dim Node As Node = Leaf.Parent
                Dim J As Integer = 1
                While J < LocalValues.Count AndAlso Node IsNot Nothing
                    Dim Index1 As Integer = ToIndex(LocalValues(J))
                    Dim Index2 As Integer = ToIndex(Node.Value)
                    If Index1 = Index2 Then
                        J += 1
                    ElseIf Index1 > Index2 Then
                        Exit While
                    End If
                    Node = Node.Parent
                End While
                If J = LocalValues.Count Then
                    C += Leaf.Count
                End If
            Next
            Return C
        End Function

        ''' <summary>
        ''' Returns at most MaxCount rules, highest Interest first, among those whose whole group
        ''' reaches MinSupport in this tree, whose Left and Right sizes lie in the given ranges, and
        ''' that IsInteresting accepts. Group counts come from this tree, while CountLeft and
        ''' CountRight come from CountTree, which defaults to this tree. No added transaction gives
        ''' an empty list, which also keeps Support from dividing by zero.
        ''' </summary>
        Public Function GenerateAssociations(MaxCount As Integer,
                                             MinSupport As Double,
                                             MinLeft As Integer,
                                             MaxLeft As Integer,
                                             MinRight As Integer,
                                             MaxRight As Integer,
                                             Interest As Func(Of Association, Double),
                                             IsInteresting As Func(Of Association, Boolean),
                                             Control As ProcessControl,
                                             Optional CountTree As FPGrowthTree(Of T) = Nothing) As List(Of Association)
            Dim List As Optimization.PriorityQueue(Of Double, Association) = Nothing
            Dim Replace As Association = Nothing
            Dim TrackingDictionary As Dictionary(Of Node, Boolean) = Nothing
            Dim BranchNodes As List(Of T) = Nothing
            Dim BranchOptionalNodes As List(Of T) = Nothing
            Dim AllGroup As List(Of T) = Nothing
            Dim Association As Association = Nothing
            Dim ChooseLeft As List(Of T) = Nothing
            Dim ChooseRight As List(Of T) = Nothing

            If CountTree Is Nothing Then CountTree = Me

            Dim R As New List(Of Association)
            If TransactionCount = 0 Then Return R
            List = New Optimization.PriorityQueue(Of Double, Association)
            Replace = Nothing
            AllGroup = New List(Of T)
            ChooseLeft = New List(Of T)
            ChooseRight = New List(Of T)
            ' Association is a scratch object reinitialized over the reused lists AllGroup,
            ' ChooseLeft and ChooseRight, so it is never stored; only copies made in Replace enter
            ' the queue.
            Association = New Association
            ' Marks nodes already placed on a processed branch.
            TrackingDictionary = New Dictionary(Of Node, Boolean)
            BranchNodes = New List(Of T)
            BranchOptionalNodes = New List(Of T)
            ' Children are visited before their parent, so once a node is tracked all its
            ' ancestors are too, and a node already reached through a processed descendant is
            ' skipped.
            TraverseBottomUp(Sub(Node As Node)
                                 If Not TrackingDictionary.ContainsKey(Node) Then
                                     ' Instantly reject nodes whose value, counted over the whole tree, is below the required
                                     ' support level, as no set holding it can reach it.  That is much faster than
                                     ' actually doing the computations.
                                     If MinSupport <= Support(Node) Then
                                         ' Splits the path up to the root: untracked nodes are
                                         ' marked and go to BranchOptionalNodes, tracked ones,
                                         ' which form the upper part of the path, to BranchNodes.
                                         Dim ParentNode As Node = Node
                                         BranchNodes.Clear()
                                         BranchOptionalNodes.Clear()
                                         While ParentNode IsNot Nothing
                                             If Not TrackingDictionary.ContainsKey(ParentNode) Then
                                                 TrackingDictionary.Add(ParentNode, True)
                                                 BranchOptionalNodes.Add(ParentNode.Value)
                                             Else
                                                 BranchNodes.Add(ParentNode.Value)
                                             End If
                                             ParentNode = ParentNode.Parent
                                         End While
                                         Dim NodeSet As List(Of T) = Node.GetSet()
                                         ' Group sizes cover every total the bounds allow, e.g. 2
                                         ' to 4 for Left 1-2 and Right 1-2.
                                         For NumElements As Integer = MinLeft + MinRight To MaxLeft + MaxRight
                                             ' BranchOptionalNodes goes in as the first list, so
                                             ' each group holds at least one node new to this
                                             ' branch; groups of tracked nodes only lay on a
                                             ' branch processed earlier.
                                             Dim FromRequiredAndOptional As New ChooseFromRequiredAndOptional(BranchOptionalNodes, BranchNodes, NumElements)
                                             While FromRequiredAndOptional.ComputeNext
                                                 ToList(FromRequiredAndOptional, AllGroup)
                                                 ' Puts the group in ascending index order before it
                                                 ' is counted and split.
                                                 SortValues(AllGroup, AllGroup, False)
                                                 Dim BothCount As Integer = GetCount(AllGroup)
                                                 If MinSupport <= Support(AllGroup) Then
                                                     ' LeftCount is clipped so Right gets NumElements -
                                                     ' LeftCount items within MinRight to MaxRight;
                                                     ' NumElements 3 with Left 1-2 and Right 1-1 allows
                                                     ' LeftCount 2 only.
                                                     For LeftCount As Integer = Math.Max(MinLeft, NumElements - MaxRight) To Math.Min(MaxLeft, NumElements - MinRight)
                                                         Dim ChooseBoth As New Chooser(Of T)(AllGroup.ToArray, LeftCount)
                                                         While ChooseBoth.ComputeNext
                                                             ToList(ChooseBoth, ChooseLeft)
                                                             ' Right receives the group items the current Left
                                                             ' selection left out.
                                                             ChooseBoth.RemainingToList(ChooseRight)
                                                             Association.Init(CountTree, AllGroup, ChooseLeft, ChooseRight, BothCount)
                                                             ' Contains rejects a rule already stored, such as
                                                             ' the same values reached along another branch.
                                                             If IsInteresting(Association) AndAlso Not List.Contains(Association) Then
                                                                 ' Replace is a fresh object or one recycled from an
                                                                 ' evicted entry; InitClone gives it its own lists,
                                                                 ' and sorting Left and Right makes equal rules
                                                                 ' compare and hash alike.
                                                                 If Replace Is Nothing Then Replace = New Association
                                                                 Replace.InitClone(Association)
                                                                 SortValues(Replace.Left, Replace.Left, False)
                                                                 SortValues(Replace.Right, Replace.Right, False)
                                                                 List.Update(Interest(Replace), Replace)
                                                                 Replace = Nothing
                                                                 ' Keeps at most MaxCount entries by dropping the
                                                                 ' lowest key, and reuses the dropped object as the
                                                                 ' next Replace.
                                                                 If List.Count > MaxCount Then
                                                                     Replace = List.RemoveMin.Value
                                                                 End If
                                                             End If
                                                         End While
                                                     Next
                                                 End If
                                             End While
                                         Next
                                     End If
                                 End If
                             End Sub,
                        Control)
            ' RemoveMin empties the queue in ascending Interest, and Reverse puts the highest
            ' first.
            While List.Count > 0
                Dim KV As KeyValuePair(Of Double, Association) = List.RemoveMin
                R.Add(KV.Value)
            End While
            R.Reverse()
            Return R
        End Function

        ''' <summary>
        ''' Post-order walk: each node's children are finished before Routine sees the node.
        ''' Cancellation is checked before each child, Finish is called whether the walk completed
        ''' or was cancelled, and recursion goes as deep as the longest path.
        ''' </summary>
        Private Sub TraverseBottomUp(Routine As Action(Of Node), Control As ProcessControl)
            Dim Automatic As Action(Of NodeList) = Sub(Children As NodeList)
                                                       For Each Child In Children
                                                           If Control IsNot Nothing AndAlso Control.Cancelled Then Exit Sub
                                                           Automatic(Child.Children)
                                                           Routine(Child)
                                                           If Control IsNot Nothing Then Control.IncrementProcessedNodeCount()
                                                       Next
                                                   End Sub
            Automatic(Roots)
            If Control IsNot Nothing Then Control.Finish()
        End Sub

        ''' <summary>
        ''' Copies the chooser's current K items into List in index order, replacing its contents.
        ''' </summary>
        Private Sub ToList(Chooser As Optimization.Chooser(Of T), List As List(Of T))
            List.Clear()
            For I As Integer = 0 To Chooser.K - 1
                List.Add(Chooser(I))
            Next
        End Sub

        ''' <summary>
        ''' Same copy for the combined chooser, so List gets the first-list items before the
        ''' second-list ones.
        ''' </summary>
        Private Sub ToList(Chooser As ChooseFromRequiredAndOptional, List As List(Of T))
            List.Clear()
            For I As Integer = 0 To Chooser.K - 1
                List.Add(Chooser(I))
            Next
        End Sub

        ''' <summary>
        ''' Share of all transactions containing every known value in Items.
        ''' </summary>
        Private Function Support(Items As List(Of T)) As Double
            Return GetCount(Items) / TransactionCount
        End Function
        ''' <summary>
        ''' Counts the node's value over every node holding it, not just this node's Count.
        ''' </summary>
        Private Function Support(Node As Node) As Double
            Return GetCount(New List(Of T)({Node.Value})) / TransactionCount
        End Function

#End Region

    End Class

End Namespace
