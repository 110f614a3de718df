Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel

Namespace ACCTivateApp.ACCTivate.DataExchange
''' <summary>
''' Public methods take and return strings, booleans and XPathNodeIterator values, and each carries
''' a Description attribute. Fixed-count overloads stand in for variable argument lists: each longer
''' form calls the next shorter one and adds one more argument.
''' </summary>
Public Class CustomXPathFunctions
    ''' <summary>
    ''' The one namespace manager, used by Xml both to build the document and to run its root
    ''' select.
    ''' </summary>
    Dim m_Namespaces As XmlNamespaceManager

    <Description("Inline If.  If Expression evalues to true, returns TruePart, otherwise FalsePart.")>
    Public Function IIf(ByVal Expression As Boolean, ByVal TruePart As Object, ByVal FalsePart As Object) As Object
        ' Both parts are ordinary arguments, so each is evaluated before the call even though only
        ' one is returned.
        If Expression Then Return TruePart
        Return FalsePart
    End Function

    ''' <summary>
    ''' First and last name are joined with a space and then trimmed. An empty first name therefore
    ''' leaves no leading space: "" and "Doe" give "Doe".
    ''' </summary>
    <Description("Concatenates first name, last name, and email together. Trims to fit Customer ID field.  E.g. ""John Doe (john.doe@example.com)""")>
    Public Function ConcatNameAndEmail(ByVal FirstName As String, ByVal LastName As String, ByVal Email As String) As String
        'Does not exceed 41 characters
        Return ConcatNameAndEmail(Trim(FirstName & " " & LastName), Email)
    End Function

    <Description("Concatenates name and email.  Trims to fit Customer ID field. E.g. ""John Doe (john.doe@example.com)""")>
    Public Function ConcatNameAndEmail(ByVal Name As String, ByVal Email As String) As String
        'Does not exceed 41 characters
        Name = Trim(Name)
        ' The calls to Trim here resolve to this class's own Trim, which wraps Strings.Trim.
        Email = Trim(Email)
        ' When either part is empty the other is returned alone, without parentheses. Otherwise
        ' the cases run from fullest to shortest. Name "John Doe" (8) with a 20-character email
        ' gives 8+20+3=31, so both fit. A 30-character name with a 15-character email gives 48,
        ' too long; 30+6=36 is under 41, so Left keeps 41-30-6=5 email characters, for a total of
        ' 30+2+5+4=41. A name of 35 or more characters makes Len+6 at least 41, and the email is
        ' dropped. The strict "<" means the truncating branch always keeps at least one email
        ' character.
        If Name = "" Then
            Return Email
        ElseIf Email = "" Then
            Return Name
        ElseIf Len(Name) + Len(Email) + 3 <= 41 Then
            'Name (Email)
            Return Name + " (" + Email + ")"
        ElseIf Len(Name) + 6 < 41 Then
            'Name (Email...)
            'Name (Ema...)
            Return Name + " (" + Left(Email, 41 - Len(Name) - 6) + "...)"
        Else
            'Name ...
            Return Left(Name, 41)
        End If
    End Function

    <Description("Returns the value of the first non-empty-string parameter.")>
    Public Function StrCoalesce(ByVal Param1 As String, ByVal Param2 As String) As String
        ' VB string comparison treats Nothing as "", so a Nothing parameter is skipped like an
        ' empty one.
        If Param1 <> "" Then
            ' A non-empty Param1 is returned as is, with no trimming, so a value of spaces still
            ' wins.
            Return Param1
        Else
            Return Param2
        End If
    End Function

    <Description("Returns the value of the first non-empty-string parameter.")>
    Public Function StrCoalesce(ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String) As String
        ' Longer overloads chain the two-parameter form from left to right, so the first non-empty
        ' value wins.
        Return StrCoalesce(StrCoalesce(Param1, Param2), Param3)
    End Function

    <Description("Returns the value of the first non-empty-string parameter.")>
    Public Function StrCoalesce(ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String, ByVal Param4 As String) As String
        Return StrCoalesce(StrCoalesce(Param1, Param2, Param3), Param4)
    End Function

    <Description("Returns the value of the first non-empty-string parameter.")>
    Public Function StrCoalesce(ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String, ByVal Param4 As String, ByVal Param5 As String) As String
        Return StrCoalesce(StrCoalesce(Param1, Param2, Param3, Param4), Param5)
    End Function

    <Description("Case-insensitive string comparison according to the system's current language.")>
    Public Function StrEquals(ByVal Param1 As String, ByVal Param2 As String) As Boolean
        ' CompareMethod.Text ignores case using the current culture. Nothing and "" compare equal.
        Return StrComp(Param1, Param2, CompareMethod.Text) = 0
    End Function

    <Description("Case-insensitive string IsIn operator.")>
    Public Function StrIsIn(ByVal Value As String, ByVal Param1 As String, ByVal Param2 As String) As Boolean
        ' OrElse stops at the first match, so later values are not compared once one equals Value.
        Return StrEquals(Value, Param1) OrElse StrEquals(Value, Param2)
    End Function

    <Description("Case-insensitive string IsIn operator.")>
    Public Function StrIsIn(ByVal Value As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String) As Boolean
        ' Each longer overload reuses the shorter one for its first values and tests only the new
        ' last value itself.
        Return StrIsIn(Value, Param1, Param2) OrElse StrEquals(Value, Param3)
    End Function

    <Description("Case-insensitive string IsIn operator.")>
    Public Function StrIsIn(ByVal Value As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String, ByVal Param4 As String) As Boolean
        Return StrIsIn(Value, Param1, Param2, Param3) OrElse StrEquals(Value, Param4)
    End Function

    <Description("Case-insensitive string IsIn operator.")>
    Public Function StrIsIn(ByVal Value As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String, ByVal Param4 As String, ByVal Param5 As String) As Boolean
        Return StrIsIn(Value, Param1, Param2, Param3, Param4) OrElse StrEquals(Value, Param5)
    End Function

    <Description("Case-insensitive string replacement function.")>
    Public Function StrReplace(ByVal Value As String, ByVal ValueToFind As String, ByVal ValueToReplace As String) As String
        ' Start 1 keeps the whole string, and count -1 replaces every occurrence. Matching ignores
        ' case.
        StrReplace = Replace(Value, ValueToFind, ValueToReplace, 1, -1, CompareMethod.Text)
    End Function

    <Description("Converts text to lower case using the system's current language.")>
    Public Function ToLower(ByVal Value As String) As String
        Return LCase(Value)
    End Function

    <Description("Converts text to upper case using the system's current language.")>
    Public Function ToUpper(ByVal Value As String) As String
        Return UCase(Value)
    End Function

    <Description("Converts strings to xml.")>
    Public Function Xml(ByVal XmlString As String) As XPathNodeIterator
        ' Each call parses the string into a new, separate document, so the returned iterator
        ' never points into the caller's source document.
        Dim d As XPathDocument = XmlRpc.NewXPathDocument(XmlString, False, False, m_Namespaces)
        Dim n As XPathNavigator = d.CreateNavigator
        ' Selecting "/" returns the document root, so the caller can navigate from there.
        Return n.Select("/", m_Namespaces)
    End Function

    <Description("Trims whitespace on the left.")>
    Public Function LTrim(ByVal Value As String) As String
        ' The Strings qualifier is required because an unqualified LTrim inside this class would
        ' resolve to this method and call itself.
        Return Strings.LTrim(Value)
    End Function

    <Description("Trims whitespace on the right.")>
    Public Function RTrim(ByVal Value As String) As String
        Return Strings.RTrim(Value)
    End Function

    <Description("Trims whitespace both left and right.")>
    Public Function Trim(ByVal Value As String) As String
        Return Strings.Trim(Value)
    End Function

    <Description("Converts string to a boolean.  Defaults to false.")>
    Public Function CBoolean(ByVal Value As String) As Boolean
        ' Qualified with Common because the unqualified name would resolve back to this same
        ' method.
        Return Common.CBoolean(Value, False, False)
    End Function

    <Description("Splits string.  Returns result in <Value> elements.")>
    Public Function [Split](ByVal Value As String, ByVal Delimiter As String) As XPathNodeIterator
        ' The result is a run of sibling elements, one per piece. For example, "a,b" with ","
        ' gives <Value>a</Value><Value>b</Value>. An empty input still yields one empty Value
        ' element, because Strings.Split returns a single empty string for it.
        Dim sb As New System.Text.StringBuilder
        sb.Append("<Value>")
        ' The flag puts the close/open pair between pieces only, so the text opens and closes
        ' exactly once around the ends.
        Dim isFirst As Boolean = True
        For Each s As String In Strings.Split(Value, Delimiter)
            If Not isFirst Then
                sb.Append("</Value><Value>")
            End If
            isFirst = False
            ' Each piece is escaped so markup characters in the data stay text inside its Value
            ' element.
            sb.Append(Common.EscapeHTML(s, False))
        Next
        sb.Append("</Value>")
        ' Unlike Xml, no namespace manager is passed here, because the built markup uses only the
        ' plain Value name.
        Dim d As XPathDocument = XmlRpc.NewXPathDocument(sb.ToString, False, False, Nothing)
        Return d.CreateNavigator.Select("/")
    End Function

    <Description("Splits string by return characters and returns line.  Line Number is 1-based.")>
    Public Function GetLine(ByVal Value As String, ByVal LineNumber As Integer) As String
        ' CRLF is folded first so that each pair counts as one break and not two. Then any lone LF
        ' is folded. Input "a" CRLF "b" LF "c" splits into three lines.
        Value = Replace(Value, vbCrLf, vbCr)
        Value = Replace(Value, vbLf, vbCr)
        ' Lines is never empty: an empty Value gives one empty line, so LineNumber 1 returns "".
        Dim Lines() As String = Strings.Split(Value, vbCr)

        ' Line numbers below 1 or past the last line return "" instead of throwing.
        If LineNumber >= 1 And LineNumber - 1 <= UBound(Lines) Then
            Return Lines(LineNumber - 1)
        Else
            Return ""
        End If
    End Function

    <Description("Converts node list into array of strings, and concatenates them into a string, inserting delimiter string between nodes.")>
    Public Function StrJoin(ByVal Values As XPathNodeIterator, ByVal Delimiter As String) As String
        Dim l As New List(Of String)
        ' MoveNext advances the caller's iterator, so it is used up after this call. An empty node
        ' set joins to an empty string before CStr2.
        Do While Values.MoveNext
            l.Add(Values.Current.Value)
        Loop

        Return Common.CStr2(Join(l.ToArray, Delimiter))
    End Function

    <Description("Converts each node set into array of strings, pairs off the items from the first array with the second array sequentially, converts each pair into a string by joining with Delimiter1, then joins the resulting strings with Delimiter2")>
    Public Function StrJoin(ByVal Values1 As XPathNodeIterator, ByVal Delimiter1 As String, ByVal Values2 As XPathNodeIterator, ByVal Delimiter2 As String) As String
        Dim l1 As New List(Of String)
        Dim l2 As New List(Of String)
        ' Both iterators are read to the end before any pairing, because the loop below needs both
        ' counts.
        Do While Values1.MoveNext
            l1.Add(Values1.Current.Value)
        Loop
        Do While Values2.MoveNext
            l2.Add(Values2.Current.Value)
        Loop

        Dim sb As New System.Text.StringBuilder
        ' Pairs by position. Items without a partner are written without Delimiter1. Example: [a,
        ' b, c] and [1, 2] with "=" and ";" give "a=1;b=2;c".
        For i As Integer = 0 To Math.Max(l1.Count, l2.Count) - 1
            ' Delimiter2 goes before every pair except the first, so it never leads or trails.
            If i > 0 Then sb.Append(Delimiter2)
            If i < l1.Count Then
                sb.Append(l1(i))
                ' Delimiter1 is written only when a partner exists, so an unmatched item stands
                ' alone.
                If i < l2.Count Then sb.Append(Delimiter1)
            End If
            ' When the second list is longer, its extra items are written with no first-list item
            ' and no Delimiter1.
            If i < l2.Count Then
                sb.Append(l2(i))
            End If
        Next

        Return sb.ToString
    End Function

    <Description("New line.")>
    Public Function NewLine() As String
        ' Always CRLF, whatever the platform. GetLine treats this pair as a single break.
        Return vbCrLf
    End Function
End Class

''' <summary>
''' Holds a single iterator that is set from outside through CurrentValue and read back through
''' either CurrentValue or current. Both read the same field, so a set through the property is seen
''' at once by current.
''' </summary>
Public Class CustomXPathTransformFunctions
    ''' <summary>
    ''' Protected, so derived classes can read or replace the iterator directly without going
    ''' through the property.
    ''' </summary>
    Protected m_Current As XPathNodeIterator

    Public Property CurrentValue As XPathNodeIterator
        Get
            Return m_Current
        End Get
        Set(ByVal value As XPathNodeIterator)
            m_Current = value
        End Set
    End Property

    ''' <summary>
    ''' Returns whatever CurrentValue was last set to, or Nothing if it was never set.
    ''' </summary>
    Public Function current() As XPathNodeIterator
        Return m_Current
    End Function
End Class
End Namespace
