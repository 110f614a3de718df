' Defines TextRegion, an inclusive start-to-end span that merges with overlapping or adjacent
' spans when added to a list. Also defines a generic key-value store whose Add and GetValue swap
' the caller's reference for a new instance instead of changing the old one. GetValue also
' refreshes the timestamp of a looked-up key and drops entries idle longer than the expiry period.
Namespace ACCTivateApp.ACCTivate
    Public Class TextRegion
        Implements IComparable(Of TextRegion)
        Public StartPosition As Integer
        Public EndPosition As Integer

        Public Sub New(StartPosition As Integer, EndPosition As Integer)
            Me.StartPosition = StartPosition
            Me.EndPosition = EndPosition
        End Sub

        Public Function CanCombine(B As TextRegion) As Boolean
            ' This is true when the spans overlap or touch. For 0–4 and 5–9 the result is 4 − 5 =
            ' −1, so they combine to 0–9. For 0–4 and 6–9 the result is −2, so they stay apart.
            Return Math.Min(EndPosition, B.EndPosition) - Math.Max(StartPosition, B.StartPosition) >= -1
        End Function

        Public Function Combine(B As TextRegion) As TextRegion
            Return New TextRegion(Math.Min(StartPosition, B.StartPosition), Math.Max(EndPosition, B.EndPosition))
        End Function

        ''' <summary>
        ''' After a merge, the combined span is added again from scratch because it may now reach
        ''' regions it did not touch before. The list ends with no combinable pairs but is not
        ''' sorted, and CompareTo orders regions by start.
        ''' </summary>
        Public Sub AddToList(List As List(Of TextRegion))
            Dim A As Integer
            For A = 0 To List.Count - 1
                If CanCombine(List(A)) Then
                    Dim C As TextRegion = Combine(List(A))
                    List.RemoveAt(A)
                    C.AddToList(List)
                    Return
                End If
            Next
            List.Add(Me)
        End Sub

        Public Function CompareTo(Other As TextRegion) As Integer Implements IComparable(Of TextRegion).CompareTo
            Return StartPosition.CompareTo(Other.StartPosition)
        End Function
    End Class

    Friend Class ImmutableExpiringDictionary(Of T1, T2)
        Public Class DictionaryEntry
            Public Timestamp As Date = Now
            Public Key As T1
            Public Value As T2
            Public Sub New(Key As T1, Value As T2)
                Me.Key = Key
                Me.Value = Value
            End Sub
        End Class

        Private m_SecondsToExpire As Integer
        Private m_List As New List(Of DictionaryEntry)

        Public Sub New(SecondsToExpire As Integer)
            m_SecondsToExpire = SecondsToExpire
        End Sub

        ''' <summary>
        ''' Entries are shared between the old and new instance, and no check is made for an
        ''' existing key, so a key can appear more than once.
        ''' </summary>
        Public Shared Sub Add(ByRef Dict As ImmutableExpiringDictionary(Of T1, T2), Key As T1, Value As T2)
            Dim NewDict As New ImmutableExpiringDictionary(Of T1, T2)(Dict.m_SecondsToExpire)
            For Each Item As DictionaryEntry In Dict.m_List
                NewDict.m_List.Add(Item)
            Next
            NewDict.m_List.Add(New DictionaryEntry(Key, Value))

            Dict = NewDict
        End Sub

        ''' <summary>
        ''' Every entry with a matching key is refreshed, and the last one found is returned. Expiry
        ''' is applied only here, and a missing key returns the default of T2.
        ''' </summary>
        Public Shared Function GetValue(ByRef Dict As ImmutableExpiringDictionary(Of T1, T2), Value As T1) As T2
            Dim NewDict As New ImmutableExpiringDictionary(Of T1, T2)(Dict.m_SecondsToExpire)
            Dim Item As DictionaryEntry = Nothing
            For Each I In Dict.m_List
                If Value.Equals(I.Key) Then
                    Item = I
                    I.Timestamp = Now
                End If
                If DateDiff(DateInterval.Second, I.Timestamp, Now) <= Dict.m_SecondsToExpire Then NewDict.m_List.Add(I)
            Next

            Dict = NewDict

            If Item IsNot Nothing Then Return Item.Value
            Dim D As T2
            Return D
        End Function
    End Class
End Namespace
