' Holds a list of ad hoc filters and combines them into one DevExpress criteria expression, where
' every non-null filter must match. AdhocFilter keeps each filter in two forms, a CriteriaOperator
' and its string, and setting either form rebuilds the other. AdhocFilters implements
' IAdhocFilters through private members that cast to and from the concrete AdhocFilter type. Its
' AsExpression runs each filter's expression through CriteriaOperatorAnd, and its AsString and
' ToString render that combined result as text.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports DevExpress.Data.Filtering

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' Extends the List class to implement a collection of 
    ''' AdhocFilter objects
    ''' </summary>
    Public Class AdhocFilters
        Inherits List(Of AdhocFilter)
        Implements IAdhocFilters

        ' IAdhocFilters implementation ============================================

        Private Sub IAdhocFilters_Add(ByVal Filter As IAdhocFilter) Implements IAdhocFilters.Add
            ' DirectCast throws InvalidCastException if the filter passed in is any IAdhocFilter
            ' other than an AdhocFilter, so only this class can be stored.
            MyBase.Add(DirectCast(Filter, AdhocFilter))
        End Sub ' Add

        Private Sub IAdhocFilters_Clear() Implements IAdhocFilters.Clear
            MyBase.Clear()
        End Sub

        Private ReadOnly Property IAdhocFilters_Count() As Integer Implements IAdhocFilters.Count
            Get
                Return MyBase.Count
            End Get
        End Property ' Count

        Private Sub IAdhocFilters_Remove(ByVal Filter As IAdhocFilter) Implements IAdhocFilters.Remove
            ' AdhocFilter does not override Equals, so List.Remove matches by reference and
            ' removes only the first occurrence of that same instance.
            MyBase.Remove(DirectCast(Filter, AdhocFilter))
        End Sub

        Private Sub IAdhocFilters_RemoveAt(ByVal Index As Integer) Implements IAdhocFilters.RemoveAt
            MyBase.RemoveAt(Index)
        End Sub

        ''' <summary>
        ''' Joins two criteria with AND, treating Nothing as "no condition": (Nothing, B) returns B
        ''' unchanged, and both Nothing returns Nothing.
        ''' </summary>
        Public Shared Function CriteriaOperatorAnd(ByVal Op1 As CriteriaOperator, ByVal Op2 As CriteriaOperator) As CriteriaOperator
            If (Op1 Is Nothing) Then
                CriteriaOperatorAnd = Op2
            ElseIf (Op2 Is Nothing) Then
                CriteriaOperatorAnd = Op1
            Else
                CriteriaOperatorAnd = New GroupOperator(GroupOperatorType.And, Op1, Op2)
            End If
        End Function

        ''' <summary>
        ''' Drops Nothing entries before grouping, so [A, Nothing, B] becomes And(A, B). A single
        ''' surviving operator is still wrapped in a one-item And group.
        ''' </summary>
        Public Shared Function CriteriaOperatorAnd(ByVal Ops As List(Of CriteriaOperator)) As CriteriaOperator
            Dim Filtered As List(Of CriteriaOperator)
            Filtered = New List(Of CriteriaOperator)
            For Each Op As CriteriaOperator In Ops
                If (Op IsNot Nothing) Then Filtered.Add(Op)
            Next

            ' With no operators left, including for an empty input list, the result is Nothing
            ' rather than an empty group.
            If (Filtered.Count = 0) Then Return Nothing
            Return New GroupOperator(GroupOperatorType.And, Filtered)
        End Function

        ''' <summary>
        ''' Builds a fresh combined expression on every read, so changes to the list or to a
        ''' filter's expression are reflected immediately. Filters whose own expression is Nothing
        ''' drop out in CriteriaOperatorAnd.
        ''' </summary>
        Public ReadOnly Property AsExpression As DevExpress.Data.Filtering.CriteriaOperator
            Get
                Dim ListOfFilters As New List(Of CriteriaOperator)

                For Each Filter As AdhocFilter In Me
                    If (Filter IsNot Nothing) Then ListOfFilters.Add(Filter.AsExpression)
                Next

                Return CriteriaOperatorAnd(ListOfFilters)
            End Get
        End Property

        Private ReadOnly Property AsExpression_IAdhocFilters As Object Implements IAdhocFilters.AsExpression
            Get
                Return AsExpression
            End Get
        End Property

        Public ReadOnly Property AsString As String
            Get
                Dim Expression As CriteriaOperator = AsExpression
                ' An empty list, or one in which every filter is blank, gives an empty string
                ' instead of calling ToString on Nothing.
                If (Expression Is Nothing) Then Return ""
                Return Expression.ToString()
            End Get
        End Property

        Private Sub SetAt(ByVal Index As Integer, ByVal Filter As IAdhocFilter) Implements IAdhocFilters.SetAt
            ' Replaces the entry at Index, which must already exist; the same cast rule as Add
            ' applies.
            MyBase.Item(Index) = DirectCast(Filter, AdhocFilter)
        End Sub

        Private Function IAdhocFilters_Item(ByVal Index As Integer) As IAdhocFilter Implements IAdhocFilters.Item
            Return MyBase.Item(Index)
        End Function

        ''' <summary>
        ''' The target is cleared first, then refilled with the same AdhocFilter instances, so both
        ''' lists share filter objects and editing one filter shows up in both. Passing Nothing just
        ''' empties this list.
        ''' </summary>
        Public Sub CopyFrom(ByVal Filters As AdhocFilters)
            Me.Clear()
            If (Filters IsNot Nothing) Then
                For I As Integer = 0 To Filters.Count - 1
                    Me.Add(Filters(I))
                Next
            End If
        End Sub

        Private Sub IAdhocFilters_CopyFrom(Filters As IAdhocFilters) Implements IAdhocFilters.CopyFrom
            CopyFrom(DirectCast(Filters, AdhocFilters))
        End Sub

        Public Overrides Function ToString() As String
            Return Me.AsString()
        End Function

    End Class ' AdhocFilters

    ''' <summary>
    ''' Contains a filter expression, both as a CriteriaOperator and as a string.
    ''' </summary>
    Public Class AdhocFilter
        Implements IAdhocFilter

        ''' <summary>
        ''' These two fields hold the same filter in two forms. Each property setter updates both
        ''' fields so that they stay consistent.
        ''' </summary>
        Private m_FilterExpression As CriteriaOperator
        Private m_FilterString As String

        ''' <summary>
        ''' The filter expressed as a CriteriaOperator.
        ''' </summary>
        ''' <returns>The filter as a CriteriaOperator</returns>
        Public Property AsExpression As CriteriaOperator
            Get
                Return m_FilterExpression
            End Get
            Set(value As CriteriaOperator)
                ' Setting Nothing also blanks the string, so AsString never returns text for a
                ' filter that has been cleared.
                m_FilterExpression = value
                If (value Is Nothing) Then
                    m_FilterString = ""
                Else
                    m_FilterString = m_FilterExpression.ToString()
                End If
            End Set
        End Property

        Private Property AsExpression_IAdhocFilter As Object Implements IAdhocFilter.AsExpression
            Get
                Return AsExpression
            End Get
            Set(value As Object)
                ' A value that is not a CriteriaOperator throws InvalidCastException here.
                AsExpression = DirectCast(value, DevExpress.Data.Filtering.CriteriaOperator)
            End Set
        End Property

        ''' <summary>
        ''' The filter expressed as a string.
        ''' </summary>
        ''' <returns>The filter as a string</returns>
        Public Property AsString() As String Implements IAdhocFilter.AsString
            Get
                Return m_FilterString
            End Get
            Set(ByVal Value As String)
                m_FilterString = Value
                ' The expression is reparsed from the new text, so malformed filter text surfaces
                ' as a parse exception from CriteriaOperator.Parse at assignment time.
                m_FilterExpression = CriteriaOperator.Parse(m_FilterString)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Me.AsString()
        End Function ' ToString

    End Class ' AdhocFilter

End Namespace
