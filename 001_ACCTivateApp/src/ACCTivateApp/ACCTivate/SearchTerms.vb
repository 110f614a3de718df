' Parses a free-text search query into terms, normalizes both the terms and the text being
' searched, and uses them in two ways: to build SQL condition and sort fragments, and to score and
' highlight text in memory. SearchTerms splits the query into SearchTerm objects that carry the +,
' -, quote and * markers, and each SearchTerm keeps its phrase normalized. SearchText wraps one
' piece of text and caches its normalized forms per term type; for phone-number text, punctuation
' is removed first. Each normalizer appends every output character together with the min and max
' indexes of the source characters it came from, so matches found in normalized text can be mapped
' back to positions in the original for highlighting. MatchScore packs several counts into the
' decimal digits of one Long, so a larger score means a better match.
Namespace ACCTivateApp.ACCTivate
Public Class SearchTerm
    Friend Const CurrentVersion As Integer = 9 'SEARCH

    Private m_Phrase As String
    Private m_Required As Boolean
    Private m_Negated As Boolean
    ''' <summary>
    ''' Set only in the constructor, and always to WITH_PUNC, so Normalize and the SQL helpers use
    ''' punctuation padding for every term.
    ''' </summary>
    Private m_TermType As SearchTermType
    Private m_Quoted As Boolean
    ''' <summary>
    ''' Phrase after its '*' markers are stripped and PadPunctuation is applied; the SQL builders
    ''' and the in-memory Contains use it, while FindMatches renormalizes Phrase instead.
    ''' </summary>
    Private m_Normalized As String
    ''' <summary>
    ''' m_BeginsWith and m_EndsWith mean the match must start or end at a word boundary in
    ''' normalized text; SearchText.Contains applies them.
    ''' </summary>
    Private m_BeginsWith As Boolean
    Private m_EndsWith As Boolean

    Private Const Punctuation As String = ".,!?:;""-()[]{}" 'SEARCH

    Public Sub New(ByVal Phrase As String, ByVal Required As Boolean, ByVal Negated As Boolean, ByVal Quoted As Boolean)
        Dim BeginsWith As Boolean
        Dim EndsWith As Boolean

        m_Phrase = Phrase
        m_Required = Required
        m_Negated = Negated
        m_Quoted = Quoted

        ' A phrase of only "*" or "**" keeps its asterisks and gives no star flags, so both
        ' boundary flags then equal Quoted.
        If m_Phrase <> "*" And m_Phrase <> "**" Then
            BeginsWith = (Left(m_Phrase, 1) = "*")
            EndsWith = (Right(m_Phrase, 1) = "*")

            If BeginsWith Then m_Phrase = Mid(m_Phrase, 2)
            If EndsWith Then m_Phrase = Left(m_Phrase, Len(m_Phrase) - 1)
        End If

        ' Stars set the boundary rules, and quoting implies both boundaries unless a star removes
        ' one: abc* gives BeginsWith only (word prefix), *abc gives EndsWith only (word suffix),
        ' plain abc gives neither (substring), "abc" gives both (whole word), and "*abc*" gives
        ' neither.
        m_BeginsWith = (m_Quoted Or EndsWith) And Not BeginsWith
        m_EndsWith = (m_Quoted Or BeginsWith) And Not EndsWith

        m_TermType = SearchTermType.WITH_PUNC 'SEARCH
        ' Computed once here, after the term type has been set, because Normalize reads
        ' m_TermType.
        m_Normalized = Normalize(m_Phrase).ToString
    End Sub

    Public ReadOnly Property Negated() As Boolean
        Get
            Return m_Negated
        End Get
    End Property

    Public ReadOnly Property TermType() As SearchTermType
        Get
            Return m_TermType
        End Get
    End Property

    Public ReadOnly Property Phrase() As String
        Get
            Return m_Phrase
        End Get
    End Property

    Public ReadOnly Property Required() As Boolean
        Get
            Return m_Required
        End Get
    End Property

    Public ReadOnly Property Quoted() As Boolean
        Get
            Return m_Quoted
        End Get
    End Property

    Public ReadOnly Property BeginsWith() As Boolean
        Get
            Return m_BeginsWith
        End Get
    End Property

    Public ReadOnly Property EndsWith() As Boolean
        Get
            Return m_EndsWith
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim s As String

        s = Phrase
        ' A missing boundary becomes a '*', so the output parses back to the same flags: plain abc
        ' prints as *abc* and abc* stays abc*. On the next lines, Negated takes precedence over
        ' Required for the prefix.
        s = (If(m_BeginsWith, "", "*")) & s & (If(m_EndsWith, "", "*"))
        s = (If(m_Quoted, """", "")) & s & (If(m_Quoted, """", ""))
        s = (If(m_Negated, "-", (If(m_Required, "+", "")))) & s

        Return s
    End Function

    Public ReadOnly Property Normalized() As String
        Get
            Return m_Normalized
        End Get
    End Property

    Public Function Normalize(ByVal Text As String) As StringWithIndexes
        Return Normalize(Text, m_TermType) 'SEARCH
    End Function

    ''' <summary>
    ''' Accepts trimmed text made of digits and group separators, optionally split by one decimal
    ''' separator, with at least one such character; with '.' and ',' as separators, "1,234.5" and
    ''' ".5" pass while "12a" and "." fail.
    ''' </summary>
    Private Shared Function IsDecimalNumber(ByVal Value As String) As Boolean
        Dim i As Integer
        Dim c_before As Integer
        Dim c_after As Integer

        ' Only the first character of each current-culture separator is compared.
        Dim decimalSeparator As Char = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0)
        Dim groupSeparator As Char = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator(0)

        Value = Trim(Value)

        While i < Value.Length AndAlso (Char.IsNumber(Value(i)) Or Value(i) = groupSeparator)
            i += 1
            c_before += 1
        End While

        If i < Value.Length AndAlso Value(i) = decimalSeparator Then
            i += 1
        End If

        While i < Value.Length AndAlso (Char.IsNumber(Value(i)) Or Value(i) = groupSeparator)
            i += 1
            c_after += 1
        End While

        Return (c_before > 0 Or c_after > 0) And i = Value.Length
    End Function

    ''' <summary>
    ''' Collapses every run of whitespace to one space and drops leading and trailing whitespace, so
    ''' "  a \t b " becomes "a b".
    ''' </summary>
    Public Shared Function NormalizeSpace(ByVal Value As StringWithIndexes) As StringWithIndexes
        Dim NewString As New StringWithIndexesBuilder

        ' Nothing gives an empty result instead of an exception; the other normalizers follow the
        ' same rule.
        If Value Is Nothing Then
            Return New StringWithIndexes("")
        Else
            Dim SpacesBegin As Integer
            Dim WordBegin As Integer
            Dim WordEnd As Integer

            WordEnd = 0

            Do While WordEnd < Value.Length
                SpacesBegin = WordEnd

                Do While WordEnd < Value.Length AndAlso Char.IsWhiteSpace(Value(WordEnd))
                    WordEnd += 1
                Loop
                WordBegin = WordEnd

                Do While WordEnd < Value.Length AndAlso Not Char.IsWhiteSpace(Value(WordEnd))
                    WordEnd += 1
                Loop

                ' Reached when only trailing whitespace is left, which is therefore dropped.
                If WordEnd = WordBegin Then Exit Do

                ' The single joining space takes the index range of the whole whitespace run it
                ' replaces, so later positions still map back to the original text.
                If NewString.Length > 0 Then NewString.Append(" ", Value.ToMinIndex(SpacesBegin), Value.ToMaxIndex(WordBegin - 1))
                NewString.Append(Value.SubstringWithIndexes(WordBegin, WordEnd - WordBegin))
            Loop

            Return NewString.ToStringWithIndexes
        End If
    End Function

    Public Shared Function NormalizeSpace(ByVal Value As String) As StringWithIndexes
        Return NormalizeSpace(New StringWithIndexes(Value))
    End Function

    ''' <summary>
    ''' Turns each punctuation character into a space and then collapses the spaces, so "a.b, c"
    ''' becomes "a b c"; each output character keeps its source index.
    ''' </summary>
    Public Shared Function RemovePunctuation(ByVal Value As StringWithIndexes) As StringWithIndexes
        Dim c As Integer
        Dim NewString As New StringWithIndexesBuilder

        If Value Is Nothing Then
            Return New StringWithIndexes("")
        Else
            For c = 0 To Value.Length - 1
                Dim theChar As Char = Value(c)
                NewString.Append((If(Char.IsPunctuation(theChar), " ", theChar)), Value.ToMinIndex(c), Value.ToMaxIndex(c))
            Next c

            Return NormalizeSpace(NewString.ToStringWithIndexes)
        End If
    End Function

    Public Shared Function RemovePunctuation(ByVal Value As String) As StringWithIndexes
        Return RemovePunctuation(New StringWithIndexes(Value))
    End Function

    ''' <summary>
    ''' Drops punctuation entirely instead of spacing it out, so "(555) 123-4567" becomes "555
    ''' 1234567" and the separators do not split the digits into extra tokens.
    ''' </summary>
    Public Shared Function OmitPunctuation(ByVal Value As StringWithIndexes) As StringWithIndexes
        Dim c As Integer
        Dim NewString As New StringWithIndexesBuilder

        If Value Is Nothing Then
            Return New StringWithIndexes("")
        Else
            For c = 0 To Value.Length - 1
                Dim theChar As Char = Value(c)
                'SEARCH
                'Omit phone number punctuation
                If Not Char.IsPunctuation(theChar) Then
                    NewString.Append(theChar, Value.ToMinIndex(c), Value.ToMaxIndex(c))
                End If
            Next c

            Return NormalizeSpace(NewString.ToStringWithIndexes)
        End If
    End Function

    Public Shared Function OmitPunctuation(ByVal Value As String) As StringWithIndexes
        Return OmitPunctuation(New StringWithIndexes(Value))
    End Function

    ''' <summary>
    ''' Surrounds each punctuation character with spaces so that it becomes its own token, e.g.
    ''' "a,b" becomes "a , b"; the added spaces share the index of the punctuation character they
    ''' surround.
    ''' </summary>
    Private Shared Function PadPunctuation(ByVal Value As StringWithIndexes) As StringWithIndexes
        Dim c As Integer
        Dim NewString As New StringWithIndexesBuilder

        If Value Is Nothing Then
            Return New StringWithIndexes("")
        Else
            For c = 0 To Value.Length - 1
                Dim theChar As Char = Value(c)
                If Char.IsPunctuation(theChar) Then 'SEARCH
                    NewString.Append(" " & theChar & " ", Value.ToMinIndex(c), Value.ToMaxIndex(c))
                Else
                    NewString.Append(theChar, Value.ToMinIndex(c), Value.ToMaxIndex(c))
                End If
            Next c

            Return NormalizeSpace(NewString.ToStringWithIndexes)
        End If
    End Function

    ''' <summary>
    ''' Splits text into alternating runs: non-numeric runs, whose punctuation is padded, and
    ''' numeric runs (digits plus current-culture decimal and group separators), which are rewritten
    ''' in canonical form; the runs are joined by single spaces.
    ''' </summary>
    Private Shared Function PadNumbers(ByVal Value As StringWithIndexes) As StringWithIndexes
        Dim c As Integer
        Dim c_begin As Integer
        Dim NewString As New StringWithIndexesBuilder
        Dim s2 As StringWithIndexes

        If Value Is Nothing Then
            Return New StringWithIndexes("")
        Else
            Dim decimalSeparator As Char = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0)
            Dim groupSeparator As Char = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator(0)

            c = 0
            While c < Value.Length
                c_begin = c
                ' Each outer pass consumes at least one character, because this loop stops only at
                ' a numeric character and the next loop consumes it.
                While c < Value.Length AndAlso Not Char.IsDigit(Value(c)) AndAlso Value(c) <> decimalSeparator AndAlso Value(c) <> groupSeparator
                    c += 1
                End While
                s2 = PadPunctuation(Value.SubstringWithIndexes(c_begin, c - c_begin))
                ' An empty non-numeric run, such as the one at the start of "12abc", adds nothing.
                If s2.Length > 0 Then
                    If NewString.Length > 0 Then NewString.Append(" ", Value.ToMinIndex(c_begin), Value.ToMaxIndex(c_begin))
                    NewString.Append(s2)
                End If

                c_begin = c
                While c < Value.Length AndAlso (Char.IsDigit(Value(c)) OrElse Value(c) = decimalSeparator OrElse Value(c) = groupSeparator)
                    c += 1
                End While
                If Not (c = c_begin) Then
                    If NewString.Length > 0 Then NewString.Append(" ", Value.ToMinIndex(c_begin), Value.ToMaxIndex(c_begin))
                    s2 = Value.SubstringWithIndexes(c_begin, c - c_begin)
                    Dim tempstr As String
                    Dim tempdecimal As Decimal
                    ' Parsing uses the current culture, so "1,000" in an English culture becomes
                    ' 1000; text such as "1.2.3" that fails to parse is kept, with its punctuation
                    ' padded.
                    If Decimal.TryParse(s2.Text, tempdecimal) Then
                        ' G29 drops trailing zeros, and then the leading zero is removed, so
                        ' "00.50" gives ".5", "007" gives "7" and "0" stays "0".
                        tempstr = tempdecimal.ToString("G29")
                        If tempstr.StartsWith("0") AndAlso Len(tempstr) > 1 Then
                            tempstr = Right(tempstr, Len(tempstr) - 1)
                        End If
                        ' The rewritten number takes the index range of the whole numeric run,
                        ' because its characters no longer match the source one to one.
                        NewString.Append(tempstr, Value.ToMinIndex(c_begin), Value.ToMaxIndex(c - 1))
                    Else
                        NewString.Append(PadPunctuation(s2))
                    End If
                End If
            End While

            Return NormalizeSpace(NewString.ToStringWithIndexes)
        End If
    End Function

    Public Shared Function Normalize(ByVal Text As String, ByVal TermType As SearchTermType) As StringWithIndexes
        Return Normalize(New StringWithIndexes(Text), TermType)
    End Function

    ''' <summary>
    ''' Dispatches on the term type; any other type returns the input unchanged.
    ''' </summary>
    Public Shared Function Normalize(ByVal Text As StringWithIndexes, ByVal TermType As SearchTermType) As StringWithIndexes
        If TermType = SearchTermType.NUMBER Then
            Return PadNumbers(Text)
        ElseIf TermType = SearchTermType.WITH_PUNC Then
            Return PadPunctuation(Text)
        ElseIf TermType = SearchTermType.PHRASE Then
            Return RemovePunctuation(Text)
        Else
            Return Text
        End If
    End Function

    Public Function PrefilterSql(ByVal Column As String) As String
        ' A cheap LIKE test: the normalized term's space-separated tokens must appear in the
        ' column in order, with anything between them, so "a , b" becomes LIKE '%a%,%b%'. ESCAPE
        ' '^' goes with PrepLIKEStringEscape.
        Return Column & " LIKE '%" & Replace(PrepLIKEStringEscape(m_Normalized), " ", "%") & "%' ESCAPE '^'"
    End Function

    Public Function TermSqlBit(ByVal Column As String) As String
        ' The full check runs in the database through dbo.fnContainsNormalizedTerm, which gets the
        ' normalized term, the term type and the quoted flag as 1 or 0.
        Return "dbo.fnContainsNormalizedTerm(" & Column & ", '" & PrepLIKEString(m_Normalized) & "', " & m_TermType & ", " & (If(m_Quoted, "1", "0")) & ")"
    End Function

    Public Function TermSqlBoolean(ByVal Column As String) As String
        ' A negated term is satisfied where the function returns 0; any other term is satisfied
        ' where it does not.
        Return TermSqlBit(Column) & " " & (If(m_Negated, "=", "<>")) & " 0"
    End Function

    Public Function ToSql(ByVal Column As String) As String
        ' The prefilter guards the function call; rows that fail the LIKE count as 0, so a negated
        ' term is satisfied for them without calling the function.
        Return "CASE WHEN " & PrefilterSql(Column) & " THEN " & TermSqlBit(Column) & " ELSE 0 END " & (If(m_Negated, "=", "<>")) & " 0"
    End Function

    Public Function ToSort(ByVal Column As String) As String
        ' Rows whose column starts with the raw phrase, not the normalized one, sort before all
        ' others.
        Return "CASE WHEN " & Column & " LIKE '" & PrepLIKEStringEscape(m_Phrase) & "%' ESCAPE '^' THEN 1 ELSE 2 END"
    End Function
End Class

Public Class SearchText
    Private m_Original As String
    ''' <summary>
    ''' One cache slot per term type, indexed by the enum value; the bound equals the number of
    ''' names, which leaves one spare slot, so SearchTermType values must lie between 0 and that
    ''' count.
    ''' </summary>
    Private m_Normalized(System.Enum.GetNames(GetType(SearchTermType)).Length) As StringWithIndexes
    ''' <summary>
    ''' When set, punctuation is removed before any normalization, both in this text and, through
    ''' Normalize, in the terms matched against it.
    ''' </summary>
    Private m_IsPhoneNumber As Boolean

    Sub New(ByVal Value As String)
        ' Nothing is stored as an empty string, so later uses of Original need no null check.
        m_Original = (If(Value, String.Empty))
    End Sub

    Sub New(ByVal Value As String, ByVal IsPhoneNumber As Boolean)
        m_Original = (If(Value, String.Empty))
        Me.m_IsPhoneNumber = IsPhoneNumber
    End Sub

    Public ReadOnly Property Original() As String
        Get
            Return m_Original
        End Get
    End Property

    ''' <summary>
    ''' Uncached counterpart of the default property, for other strings such as a term's phrase, so
    ''' that they get the same phone-number treatment as this text.
    ''' </summary>
    Public Function Normalize(ByVal Value As String, ByVal TermType As SearchTermType) As StringWithIndexes
        If m_IsPhoneNumber Then
            Return SearchTerm.Normalize(SearchTerm.OmitPunctuation(Value), TermType)
        Else
            Return SearchTerm.Normalize(Value, TermType)
        End If
    End Function

    Default Public ReadOnly Property Normalized(ByVal TermType As SearchTermType) As StringWithIndexes
        Get
            ' Filled lazily; a slot that is Nothing has not been computed yet.
            If m_Normalized(TermType) Is Nothing Then
                If m_IsPhoneNumber Then
                    m_Normalized(TermType) = SearchTerm.Normalize(SearchTerm.OmitPunctuation(m_Original), TermType)
                Else
                    m_Normalized(TermType) = SearchTerm.Normalize(m_Original, TermType)
                End If
            End If

            Return m_Normalized(TermType)
        End Get
    End Property

    ''' <summary>
    ''' Checks case-insensitively that the words of ToFind occur in Value in the same order without
    ''' overlapping; "a , b" is found in "a,b" and in "a - x, b" but not in "b, a". Contains runs it
    ''' on the original text before any normalization.
    ''' </summary>
    Public Shared Function Prefilter(ByVal Value As String, ByVal ToFind As String, Optional ByVal Wildcard As String = " ") As Boolean
        Dim i As Integer
        Dim StartPos As Integer
        Dim Words() As String

        ToFind = Trim(ToFind)

        Words = Split(ToFind, Wildcard)
        StartPos = 1

        For i = 0 To UBound(Words)
            ToFind = Words(i)
            StartPos = InStr(StartPos, Value, ToFind, CompareMethod.Text)
            If StartPos <= 0 Then Return False
            ' The next search starts after the whole word just found.
            StartPos = StartPos + Len(ToFind)
        Next i

        Return True
    End Function

    Public Function Contains(ByVal Term As SearchTerm) As Boolean
        Return Contains(Term.Normalized, Term.TermType, Term.BeginsWith, Term.EndsWith)
    End Function

    Public Function Contains(ByVal NormalizedToFind As String, ByVal TermType As SearchTermType, ByVal BeginsWith As Boolean, ByVal EndsWith As Boolean) As Boolean
        ' Normalized(TermType) is computed and cached only if this cheap check on the original
        ' passes.
        If Prefilter(Original, NormalizedToFind) Then
            Return Contains(Normalized(TermType).Text, NormalizedToFind, BeginsWith, EndsWith)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Word boundaries are spaces because normalized text has single spaces between tokens. In "red
    ''' apple pie", "app" matches with no flags or with BeginsWith only, "pie" matches with EndsWith
    ''' only or with both, and "apple" with both flags is found through the space-padded form.
    ''' </summary>
    Public Shared Function Contains(ByVal Text As String, ByVal ToFind As String, ByVal BeginsWith As Boolean, ByVal EndsWith As Boolean) As Boolean
        If (Not BeginsWith) And (Not EndsWith) Then
            Return Text.IndexOf(ToFind, StringComparison.CurrentCultureIgnoreCase) >= 0
        ElseIf BeginsWith And (Not EndsWith) Then
            Return Text.StartsWith(ToFind, StringComparison.CurrentCultureIgnoreCase) _
                OrElse Text.IndexOf(" " & ToFind, StringComparison.CurrentCultureIgnoreCase) >= 0
        ElseIf (Not BeginsWith) And EndsWith Then
            Return Text.EndsWith(ToFind, StringComparison.CurrentCultureIgnoreCase) _
                OrElse Text.IndexOf(ToFind & " ", StringComparison.CurrentCultureIgnoreCase) >= 0
        Else
            Return Text.Equals(ToFind, StringComparison.CurrentCultureIgnoreCase) _
                OrElse Text.StartsWith(ToFind & " ", StringComparison.CurrentCultureIgnoreCase) _
                OrElse Text.EndsWith(" " & ToFind, StringComparison.CurrentCultureIgnoreCase) _
                OrElse Text.IndexOf(" " & ToFind & " ", StringComparison.CurrentCultureIgnoreCase) >= 0
        End If
    End Function

    Friend Function FindMatches(ByVal Term As SearchTerm) As List(Of MatchInfo)
        ' Searches this text's normalized form for the term's Phrase run through this text's
        ' Normalize, not for the cached Term.Normalized, so phone-number text also removes
        ' punctuation from the term; MatchInfo.FindMatches decides which matches come back.
        Return ACCTivate.MatchInfo.FindMatches(Normalized(Term.TermType), Normalize(Term.Phrase, Term.TermType).ToString, Term.BeginsWith, Term.EndsWith) 'SEARCH
    End Function

    Friend Function FindBestMatch(ByVal Term As SearchTerm, ByVal PreviousMatchPositions As List(Of Integer)) As MatchInfo
        Dim MatchedPositions As List(Of MatchInfo)

        MatchedPositions = FindMatches(Term)

        ' Choosing among the matches, given the positions already taken by earlier terms, is left
        ' to MatchInfo.FindBestMatch; MatchScore treats a Nothing result as no match.
        Return ACCTivate.MatchInfo.FindBestMatch(MatchedPositions, PreviousMatchPositions)
    End Function
End Class

Public Class SearchTerms
    Inherits List(Of SearchTerm)
    Implements ACCTivateApp.ACCTivateAppInterfaces.ISearchTerms

    ''' <summary>
    ''' Tokenizes the query: a term may start with one of '-' (Negated) or '+' (Required), then an
    ''' optional opening quote; a quoted term runs to the next quote or to the end, and an unquoted
    ''' one to the next whitespace. +red -"blue car" wid* yields required red, negated quoted blue
    ''' car, and prefix wid.
    ''' </summary>
    Public Sub New(ByVal Text As String)
        Dim Begin As Integer
        Dim Finish As Integer
        Dim Required As Boolean
        Dim Negated As Boolean
        Dim Quoted As Boolean

        Text = Trim(Text)

        Begin = 0
        While Begin < Len(Text)
            While Begin < Len(Text) AndAlso Char.IsWhiteSpace(Text, Begin)
                Begin = Begin + 1
            End While
            If Begin >= Len(Text) Then Exit While

            Required = False
            Negated = False
            Quoted = False

            If Text(Begin) = "-" Then
                Negated = True
                Begin = Begin + 1
            ElseIf Text(Begin) = "+" Then
                Required = True
                Begin = Begin + 1
            End If
            ' A trailing '-', '+' or lone quote ends parsing without adding a term.
            If Begin >= Len(Text) Then Exit While

            If Text(Begin) = """" Then
                Quoted = True
                Begin = Begin + 1
            End If
            If Begin >= Len(Text) Then Exit While

            Finish = Begin
            If Quoted Then
                While Finish < Len(Text) AndAlso Text(Finish) <> """"
                    Finish = Finish + 1
                End While
            Else
                While Finish < Len(Text) AndAlso Not Char.IsWhiteSpace(Text, Finish)
                    Finish = Finish + 1
                End While
            End If

            Dim SearchTermPhrase As String
            SearchTermPhrase = Text.Substring(Begin, Finish - Begin)

            If SearchTermPhrase <> "" Then
                Dim t As New SearchTerm(SearchTermPhrase, Required, Negated, Quoted)
                ' Terms that normalize to nothing, such as a quoted run of spaces, are dropped.
                If t.Normalized <> "" Then Add(t)
            End If

            ' Skips the closing quote or the whitespace that ended the term; after a quoted term
            ' this may land on a non-space character, which then starts the next term.
            Begin = Finish + 1
        End While
    End Sub

    Public Sub New(ByVal Terms As List(Of SearchTerm))
        AddRange(Terms)
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Appends the term's SQL, joined by AND when the term being added is required or negated and
    ''' by OR otherwise; earlier terms do not affect the choice.
    ''' </summary>
    Private Sub ConvertTermToSQL(ByVal Term As SearchTerm, ByRef SQL As String, ByVal Column As String)
        If SQL <> "" Then
            If Term.Required Or Term.Negated Then
                SQL = SQL & " AND "
            Else
                SQL = SQL & " OR "
            End If
        End If

        SQL = SQL & Term.ToSql(Column)
    End Sub

    ''' <summary>
    ''' Appends one prefilter clause with the chosen joiner, or with no joiner when it is the first
    ''' clause.
    ''' </summary>
    Private Sub ConvertTermToPrefilterSQL(ByVal Term As SearchTerm, ByRef SQL As String, ByVal Column As String, ByVal AndTerm As Boolean)
        If SQL <> "" Then
            SQL = SQL & (If(AndTerm, " AND ", " OR "))
        End If

        SQL = SQL & Term.PrefilterSql(Column)
    End Sub

    Public Function TermsSql(ByVal Column As String) As String
        ' Passes the whole query, as rebuilt by ToString, to dbo.fnContains.
        Return "dbo.fnContains(" & Column & ", '" & PrepLIKEString(ToString()) & "')"
    End Function

    ''' <summary>
    ''' Builds a WHERE condition in which a LIKE prefilter guards the scoring expression from
    ''' ToContains. Each required term's column clauses are ORed inside parentheses and these groups
    ''' are ANDed; every column clause of an optional term goes into one OR list; negated terms add
    ''' no prefilter. Because AND binds tighter, the result evaluates as (all required groups) OR
    ''' (any optional clause).
    ''' </summary>
    Public Overloads Function ToSql(ByVal Columns As String) As String
        Dim ColumnList() As String
        Dim s As New System.Text.StringBuilder

        Dim OptionalPrefilter As String = ""
        Dim RequiredPrefilter As String = ""
        Dim CombinedPrefilter As String = ""
        Dim ContainsSQL As String = ""

        ' With no terms this returns an empty string rather than a condition.
        If Count = 0 Then Return ""

        ColumnList = Split(Trim(Columns), ",")

        For Each Term As SearchTerm In Me
            Dim TermPrefilter As String = ""
            For Each c As String In ColumnList
                If Term.Required Then
                    ConvertTermToPrefilterSQL(Term, TermPrefilter, c, False)
                ElseIf Not Term.Negated Then
                    ConvertTermToPrefilterSQL(Term, OptionalPrefilter, c, False)
                End If
            Next c
            If TermPrefilter <> "" Then
                TermPrefilter = "(" & TermPrefilter & ")"
            End If
            RequiredPrefilter = RequiredPrefilter & (If(RequiredPrefilter <> "" And TermPrefilter <> "", " AND ", "")) & TermPrefilter
        Next

        CombinedPrefilter = RequiredPrefilter & (If(RequiredPrefilter <> "" And OptionalPrefilter <> "", " OR ", "")) & OptionalPrefilter

        ContainsSQL = ToContains(Columns)

        ' When no term is required or optional, the scoring expression stands alone.
        If CombinedPrefilter <> "" Then
            s.Append("CASE WHEN " & CombinedPrefilter & " THEN " & ContainsSQL & " ELSE 0 END <> 0")
        Else
            s.Append(ContainsSQL & " <> 0")
        End If

        Return s.ToString
    End Function

    ''' <summary>
    ''' Builds a 1/0 expression over the trimmed, non-blank column names. One column uses
    ''' dbo.fnContainsScore; more use dbo.fnContainsScore10, which always gets the query plus
    ''' exactly ten column arguments. Three columns become three names and seven NULLs, columns
    ''' after the tenth are left out, and no columns gives an empty string.
    ''' </summary>
    Friend Function ToContains(ByVal Columns As String) As String
        Dim ColumnList() As String
        Dim s As New System.Text.StringBuilder
        Dim list As New List(Of String)

        ColumnList = Split(Trim(Columns), ",")

        For Each c As String In ColumnList
            c = Trim(c)
            If c <> "" Then
                list.Add(c)
            End If
        Next c

        If list.Count = 1 Then
            s.Append("CASE WHEN dbo.fnContainsScore(")
            s.Append(list(0))
            s.Append(", '" & PrepLIKEString(ToString) & "') > 0 THEN 1 ELSE 0 END")
        ElseIf list.Count > 1 Then
            Dim i As Integer
            s.Append("CASE WHEN dbo.fnContainsScore10('" & PrepLIKEString(ToString) & "'")
            For i = 0 To Math.Min(list.Count, 10) - 1
                s.Append(", ")
                s.Append(list(i))
            Next i
            ' Pads the arguments to ten; the loop runs zero times when there are ten or more
            ' columns.
            For i = list.Count To 9
                s.Append(", NULL")
            Next i
            s.Append(") > 0 THEN 1 ELSE 0 END")
        End If

        Return s.ToString
    End Function

    ''' <summary>
    ''' An ORDER BY fragment with the same column handling as ToContains, sorting by the database
    ''' score, highest first.
    ''' </summary>
    Public Function ToSort(ByVal Columns As String) As String
        Dim ColumnList() As String
        Dim s As New System.Text.StringBuilder
        Dim list As New List(Of String)

        ColumnList = Split(Trim(Columns), ",")

        For Each c As String In ColumnList
            c = Trim(c)
            If c <> "" Then
                list.Add(c)
            End If
        Next c

        If list.Count = 1 Then
            s.Append("dbo.fnContainsScore(")
            s.Append(list(0))
            s.Append(", '" & PrepLIKEString(ToString) & "') DESC")
        ElseIf list.Count > 1 Then
            Dim i As Integer
            s.Append("dbo.fnContainsScore10('" & PrepLIKEString(ToString) & "'")
            For i = 0 To Math.Min(list.Count, 10) - 1
                s.Append(", ")
                s.Append(list(i))
            Next i
            For i = list.Count To 9
                s.Append(", NULL")
            Next i
            s.Append(") DESC")
        End If

        Return s.ToString
    End Function

    ''' <summary>
    ''' The interface members go through MatchScore; any positive score counts as a match.
    ''' </summary>
    Private Function Match(ByVal Text As String) As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.ISearchTerms.Match
        Return MatchScore(Text) > 0
    End Function

    Public Function Match(ByVal Text As SearchText) As Boolean
        Return MatchScore(Text) > 0
    End Function

    Private Function ISearchTerms_MatchScore(ByVal Text As String) As Object Implements ACCTivateApp.ACCTivateAppInterfaces.ISearchTerms.MatchScore
        Return MatchScore(Text)
    End Function

    ''' <summary>
    ''' Treats Value as decimal digits and adds AmountToAdd to the DigitCount-digit field whose
    ''' lowest digit is DigitIdx, capping the field at all nines so nothing carries into higher
    ''' fields. For AddDigits(7, 1, 50000000, 12) the field is 5 and min(17, 9) - 5 = 4, so the
    ''' result is 90000000.
    ''' </summary>
    Private Function AddDigits(ByVal DigitIdx As Integer, ByVal DigitCount As Integer, ByVal Value As Long, ByVal AmountToAdd As Long) As Long
        Dim dblPower As Long
        Dim dblDigit As Long

        dblPower = CLng(10 ^ DigitIdx)
        ' Integer division binds tighter than Mod, so this isolates the field's current value.
        dblDigit = Value \ dblPower Mod CLng(10 ^ DigitCount)
        AmountToAdd = Math.Min(dblDigit + AmountToAdd, CLng(10 ^ DigitCount) - 1) - dblDigit  'Prevent higher level digits from being overloaded
        Return Value + dblPower * AmountToAdd
    End Function

    Private Function AddDigit(ByVal DigitIdx As Integer, ByVal Value As Long, ByVal AmountToAdd As Integer) As Long
        Return AddDigits(DigitIdx, 1, Value, AmountToAdd)
    End Function

    Private Function IncrementDigit(ByVal DigitIdx As Integer, ByVal Value As Long) As Long
        Return AddDigits(DigitIdx, 1, Value, 1)
    End Function

    ''' <summary>
    ''' Score layout in decimal digits: digit c-1 counts terms whose best classification is c, digit
    ''' 7 holds the most terms found in order within one value, digit 8 holds the number of matched
    ''' terms, and digits 9 to 11 hold a header bonus. Zero means rejected: a negated term was found
    ''' in some value, or a required term matched in none.
    ''' </summary>
    Public Function MatchScore(ByVal Values As List(Of SearchText)) As Long
        Dim value_idx As Integer
        Dim term_idx As Integer

        'SEARCH
        Dim MatchPositions As New List(Of Integer)

        ' Best classification for each term across all values, indexed by the term's position.
        Dim MatchesPerSearchTerm(Count - 1) As Integer

        Dim MaxMatchCount As Integer
        Dim ThisMatchCount As Integer
        Dim MatchedTermCount As Integer
        Dim score As Long

        For Each Text As SearchText In Values
            ' Positions restart for each value; they collect the matches of earlier terms in the
            ' same value, for FindBestMatch and for the in-order count.
            MatchPositions.Clear()

            value_idx = 0
            ThisMatchCount = 0

            For Each Term As SearchTerm In Me
                If Term.Negated Then
                    If Text.Contains(Term) Then
                        ' Finding one negated term in any value rejects the whole set.
                        Return 0
                    End If
                Else
                    Dim Match As MatchInfo = Text.FindBestMatch(Term, MatchPositions)
                    If Not Match Is Nothing Then
                        If MatchPositions.Count > 0 Then
                            ' A term counts as in order when its match lands after the previous
                            ' match; the first matching term is not counted, so three terms in
                            ' order give 2.
                            If Match.Position > MatchPositions(MatchPositions.Count - 1) Then
                                ThisMatchCount += 1
                            End If
                        End If

                        MatchPositions.Add(Match.Position)

                        If Match.Classification > MatchesPerSearchTerm(value_idx) Then
                            MatchesPerSearchTerm(value_idx) = Match.Classification
                        End If
                    End If
                End If

                ' Advances once per term, negated terms included, so it indexes
                ' MatchesPerSearchTerm by term.
                value_idx += 1
            Next Term

            ' Only the in-order count of the best value is kept.
            MaxMatchCount = Math.Max(MaxMatchCount, ThisMatchCount)
        Next Text

        'SEARCH
        term_idx = 0
        ' Worked example: two non-required terms, both of classification 3, found in order in one
        ' value give 200 from this loop, 200000000 for two matched terms and 10000000 for one
        ' in-order step, a total of 210000200.
        For Each Term As SearchTerm In Me
            Dim MatchClassification As Integer = MatchesPerSearchTerm(term_idx)
            If MatchClassification = 0 Then
                If Term.Required Then
                    Return 0
                End If
            Else
                ' Each matched term adds one to the digit for its classification, so two terms of
                ' classification 3 add 200.
                score = IncrementDigit(MatchClassification - 1, score)
                MatchedTermCount += 1
            End If

            term_idx += 1
        Next Term

        'Number of terms matched
        score = AddDigit(8, score, MatchedTermCount)

        'Number of terms found in order
        score = AddDigit(7, score, MaxMatchCount)

        ' With several values, the first is treated as a header: it is scored alone by a recursive
        ' call that does not recurse again, and digits 4 to 6 of its score are added into the
        ' three-digit field at digits 9 to 11.
        If Values.Count > 1 Then
            'SEARCH: Add match score for header
            Dim LineScore As New List(Of SearchText)
            Dim HeaderScore As Long

            LineScore.Add(Values(0))
            HeaderScore = MatchScore(LineScore)
            ' A header score of 1230450000 gives 1230450000 \ 10000 = 123045, and Mod 1000 gives
            ' 45.
            HeaderScore = HeaderScore \ 10000 Mod 1000

            score = AddDigits(9, 3, score, HeaderScore)
        End If

        Return score

    End Function

    ''' <summary>
    ''' Interface entry for an array of strings, one per value, all scored together.
    ''' </summary>
    Private Function MatchScoreArray(ByRef Text() As String) As Object Implements ACCTivateApp.ACCTivateAppInterfaces.ISearchTerms.MatchScoreArray
        Return MatchScore(Text)
    End Function

    ''' <summary>
    ''' Scores each row of the two-dimensional array separately, with its columns as that row's
    ''' values and the first column as the header; Values is refilled for every row.
    ''' </summary>
    Private Function MatchScoreArray2(ByRef Text(,) As String) As Object() Implements ACCTivateApp.ACCTivateAppInterfaces.ISearchTerms.MatchScoreArray2
        Dim scores(Text.GetUpperBound(0)) As Object
        Dim Values(Text.GetUpperBound(1)) As String
        Dim r As Integer
        Dim c As Integer

        For r = 0 To Text.GetUpperBound(0)
            For c = 0 To Text.GetUpperBound(1)
                Values(c) = Text(r, c)
            Next c

            scores(r) = MatchScore(Values)
        Next r

        Return scores
    End Function

    ''' <summary>
    ''' A value whose digit 8 equals the number of non-negated terms, e.g. 300000000 for three,
    ''' matching the matched-term digit of MatchScore.
    ''' </summary>
    Public Function ScoreThreshold() As Long
        Dim SearchTermWeight As Integer

        For Each Term As SearchTerm In Me
            If Not Term.Negated Then
                SearchTermWeight += 1
            End If
        Next
        Return AddDigit(8, 0, SearchTermWeight)
    End Function

    Public Function MatchScore(ByVal Text() As String) As Decimal
        Dim Values As New List(Of SearchText)
        For Each s In Text
            Values.Add(New SearchText(s))
        Next

        MatchScore = MatchScore(Values)

    End Function

    Public Function MatchScore(ByVal Text As String) As Decimal
        Return MatchScore(New SearchText(Text))
    End Function

    Public Function MatchScore(ByVal Text As SearchText) As Decimal
        Dim score As Decimal
        Dim Values As New List(Of SearchText)

        Values.Add(Text)
        score = MatchScore(Values)

        Return score
    End Function

    ''' <summary>
    ''' Walks the regions, appending the escaped text before each region, then the escaped region
    ''' between the given begin and end markers; region ends are inclusive indexes into Original.
    ''' Regions must be ascending and must not overlap, or Substring gets a negative length.
    ''' </summary>
    Public Function HighlightXml(ByVal Text As SearchText, ByVal XmlHighlightBegin As String, ByVal XmlHighlightEnd As String) As String
        Dim NewString As New System.Text.StringBuilder
        Dim LastPosition As Integer = 0
        Dim Regions As List(Of TextRegion)
        Regions = GetHighlightRegions(Text)

        For Each Region As TextRegion In Regions
            NewString.Append(EscapeHTML(Text.Original.Substring(LastPosition, Region.StartPosition - LastPosition), True))
            NewString.Append(XmlHighlightBegin)
            NewString.Append(EscapeHTML(Text.Original.Substring(Region.StartPosition, Region.EndPosition - Region.StartPosition + 1), True))
            NewString.Append(XmlHighlightEnd)
            LastPosition = Region.EndPosition + 1
        Next Region

        ' Copies the tail after the last region, or the whole text when there are no regions.
        NewString.Append(EscapeHTML(Text.Original.Substring(LastPosition, Text.Original.Length - LastPosition), True))

        Return NewString.ToString()
    End Function

    Public Function HighlightXml(ByVal Text As String, ByVal IsPhoneNumber As Boolean, ByVal XmlHighlightBegin As String, ByVal XmlHighlightEnd As String) As String
        Return HighlightXml(New SearchText(Text, IsPhoneNumber), XmlHighlightBegin, XmlHighlightEnd)
    End Function

    ''' <summary>
    ''' Collects every match of every non-negated term as a position range in the original text,
    ''' adding each through TextRegion.AddToList and sorting the list at the end.
    ''' </summary>
    Public Function GetHighlightRegions(ByVal Text As SearchText) As List(Of TextRegion)
        Dim Regions As New List(Of TextRegion)

        For Each Term As SearchTerm In Me
            If Not Term.Negated Then
                Dim Matches As List(Of MatchInfo)
                Matches = Text.FindMatches(Term)

                For Each Match As MatchInfo In Matches
                    Dim Match2 As New TextRegion(Match.Position, Match.EndPosition)
                    Match2.AddToList(Regions)
                Next
            End If
        Next Term

        Regions.Sort()

        Return Regions
    End Function

    ''' <summary>
    ''' Rebuilt query text with explicit '*' markers; the SQL scoring functions receive this text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim TermStrings As New List(Of String)

        For Each t As SearchTerm In Me
            TermStrings.Add(t.ToString)
        Next

        Return Strings.Join(TermStrings.ToArray, " ")

    End Function
End Class

End Namespace
