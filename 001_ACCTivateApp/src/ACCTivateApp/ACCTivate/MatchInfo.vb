' Finds case-insensitive occurrences of a search string in a StringWithIndexes and grades each one
' by how it sits against whitespace-separated words. FindMatches scans the text and gets a grade
' from 1 to 7 for each hit from ClassifyPosition. It keeps only the hits that fit the requested
' word-boundary mode and maps them back to original indices through the text's index tables.
' FindBestMatch then picks one MatchInfo, preferring positions not used before.
Namespace ACCTivateApp.ACCTivate
Public Class MatchInfo
    Public Position As Integer
    Public EndPosition As Integer
    Public Classification As Integer
    Public Sub New(Position As Integer, EndPosition As Integer, Classification As Integer)
        Me.Position = Position
        Me.EndPosition = EndPosition
        Me.Classification = Classification
    End Sub

    ''' <summary>
    ''' The search restarts one character after each hit, so overlapping occurrences are all
    ''' reported. A kept hit's start is the min index of its first character and its end is the max
    ''' index of its last.
    ''' </summary>
    Friend Shared Function FindMatches(Text As StringWithIndexes, ToFind As String, BeginsWith As Boolean, EndsWith As Boolean) As List(Of MatchInfo)
        Dim Pos As Integer, Classification As Integer

        Dim Ret As New List(Of MatchInfo)

        If ToFind = "" Then Return Ret

        Pos = -1
        Do
            Pos = Text.Text.IndexOf(ToFind, Pos + 1, StringComparison.CurrentCultureIgnoreCase)
            If Pos < 0 Then Exit Do
            Classification = ClassifyPosition(Text.Text, ToFind, Pos)
            ' And binds tighter than Or, so each line is one mode: ends-only accepts 2, 4 and 7;
            ' begins-only accepts 3 to 7; both accepts 4, 6 and 7; neither accepts every hit.
            If Not BeginsWith And EndsWith And Common.IsIn(Classification, 2, 4, 7) Or
               BeginsWith And Not EndsWith And Common.IsIn(Classification, 3, 4, 5, 6, 7) Or
               BeginsWith And EndsWith And Common.IsIn(Classification, 4, 6, 7) Or
               Not BeginsWith And Not EndsWith Then
                Ret.Add(New MatchInfo(Text.ToMinIndex(Pos), Text.ToMaxIndex(Pos + ToFind.Length - 1), Classification))
            End If
        Loop

        Return Ret
    End Function

    ''' <summary>
    ''' Grades: 7 whole text, 6 at start and followed by whitespace, 5 at start otherwise, 4 whole
    ''' word, 3 begins a word, 2 ends a word, 1 inside a word, 0 no position. Example: "cat" in "a
    ''' cat" at 2 has whitespace before it and the text end after it, so it gets 4.
    ''' </summary>
    Friend Shared Function ClassifyPosition(Text As String, ToFind As String, Position As Integer) As Integer
        Dim BeginsWord As Boolean
        Dim EndsWord As Boolean

        If Position < 0 Then Return 0
        ' Equal lengths can only match at position 0, so this check must come before the
        ' start-of-text cases.
        If Len(Text) = Len(ToFind) Then Return 7
        If Position = 0 Then
            If Position + Len(ToFind) < Len(Text) AndAlso Char.IsWhiteSpace(Text(Position + Len(ToFind))) Then
                Return 6
            Else
                Return 5
            End If
        End If
        If Char.IsWhiteSpace(Text(Position - 1)) Then BeginsWord = True
        If Position = Len(Text) - Len(ToFind) OrElse Position + Len(ToFind) < Len(Text) AndAlso Char.IsWhiteSpace(Text(Position + Len(ToFind))) Then EndsWord = True


        If BeginsWord Then
            If EndsWord Then
                Return 4	 ' Matches a word
            Else
                Return 3	' Begins a word
            End If
        Else
            If EndsWord Then
                Return 2  ' Ends a word
            Else
                Return 1  ' Matches something within a word
            End If
        End If
    End Function

    ''' <summary>
    ''' Only a strictly higher grade replaces the current choice, so ties keep the earliest match.
    ''' If every match is at a used position, the second pass ignores that filter. An empty list
    ''' yields Nothing.
    ''' </summary>
    Friend Shared Function FindBestMatch(Matches As List(Of MatchInfo), PreviousMatchPositions As List(Of Integer)) As MatchInfo
        Dim BestMatch As MatchInfo = Nothing

        For Each Match In Matches
            If PreviousMatchPositions.Contains(Match.Position) Then Continue For

            If BestMatch Is Nothing OrElse Match.Classification > BestMatch.Classification Then
                BestMatch = Match
            End If
        Next
        If BestMatch Is Nothing Then
            For Each Match In Matches
                If BestMatch Is Nothing OrElse Match.Classification > BestMatch.Classification Then
                    BestMatch = Match
                End If
            Next
        End If

        Return BestMatch
    End Function
End Class
End Namespace
