Namespace ACCTivateApp.ACCTivate.Optimization
    Public Class Permutator(Of T)
        Private m_Choices() As T
        Private m_PermutationCounter() As Integer
        Private m_PermutationIndices() As Integer
        Private m_Remaining() As Integer
        Private m_Finished As Boolean

        Public Sub New(ByVal Choices() As T)
            m_Choices = Choices
            ReDim m_PermutationCounter(m_Choices.Length - 1)
            ReDim m_PermutationIndices(m_Choices.Length - 1)
            ReDim m_Remaining(m_Choices.Length - 1)
        End Sub

        ''' <summary>
        ''' Returns True once for each ordering, and Item reflects that ordering until the next
        ''' call. For Length 2, the first call gives [0,1] and the second gives [1,0]; both return
        ''' True. The third call wraps the counter, rewrites the indices to [0,1] and returns False.
        ''' </summary>
        Public Function ComputeNext() As Boolean
            Dim NRemaining As Integer = m_Choices.Length
            For I As Integer = 0 To m_Choices.Length - 1
                m_Remaining(I) = I
            Next
            For I As Integer = 0 To m_PermutationCounter.Length - 1
                Dim R = m_PermutationCounter(I)
                m_PermutationIndices(I) = m_Remaining(R)
                ' The chosen slot is filled with the last unused index and the pool shrinks by
                ' one, so each index is used exactly once.
                m_Remaining(R) = m_Remaining(NRemaining - 1)
                NRemaining -= 1
            Next
            Return IncrementPermutation()
        End Function

        ''' <summary>
        ''' Adds one to the counter from the last digit, carrying leftward. When every digit wraps
        ''' to 0, the counter has returned to the first ordering and m_Finished stays True.
        ''' </summary>
        Private Function IncrementPermutation() As Boolean
            Dim WasFinished As Boolean = m_Finished
            m_Finished = True

            For I = m_PermutationCounter.Length - 1 To 0 Step -1
                Dim Cnt As Integer = m_PermutationCounter.Length - I
                m_PermutationCounter(I) += 1
                If m_PermutationCounter(I) >= Cnt Then
                    m_PermutationCounter(I) = 0
                Else
                    m_Finished = False
                    Exit For
                End If
            Next

            ' The call that completes the wrap still returns True, because the ordering it just
            ' decoded is the last one. Only the call after that returns False.
            Return Not WasFinished
        End Function

        Public ReadOnly Property Length() As Integer
            Get
                Return m_Choices.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return m_Choices(m_PermutationIndices(Index))
            End Get
        End Property

        ''' <summary>
        ''' Computes N choose K. K is first replaced by N-K when that is smaller. The product of the
        ''' top K factors is then divided by 1, 2, …, K in turn, and each division is exact.
        ''' Choose(5,3) uses K=2, giving 5*4=20, then 20/1=20 and 20/2=10.
        ''' </summary>
        Public Shared Function Choose(ByVal N As Integer, ByVal K As Integer) As Long
            If N - K < K Then K = N - K
            Dim Numer As Long = 1
            For I = N To N - K + 1 Step -1
                Numer *= I
            Next
            For I = 1 To K
                Numer \= I
            Next
            Choose = Numer
        End Function
    End Class
End Namespace
