Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' The shared helpers of Common that the other files call: null handling for database values,
    ''' GUID text, quoting, dates, INI and XPath look-ups, and password encryption.
    ''' </summary>
    Partial Public Class Common

#Region "Null handling"

        Private Shared Function IsNullValue(ByVal Value As Object) As Boolean
            Return Value Is Nothing OrElse IsDBNull(Value)
        End Function

        ''' <summary>
        ''' NotNullValue replaces a value that is not null; when it is Nothing the value itself is
        ''' returned, so IfNull(X, DBNull.Value) is SQL's ISNULL.
        ''' </summary>
        Public Shared Function IfNull(ByVal Value As Object, Optional ByVal NullValue As Object = Nothing, Optional ByVal NotNullValue As Object = Nothing) As Object
            If IsNullValue(Value) Then Return NullValue
            Return If(NotNullValue, Value)
        End Function

        Public Shared Function DefaultIfNull(ByVal Value As Object, ByVal DefaultValue As Object) As Object
            Return If(IsNullValue(Value), DefaultValue, Value)
        End Function

        Public Shared Function NothingIfNull(ByVal Value As Object) As Object
            Return If(IsNullValue(Value), Nothing, Value)
        End Function

        Public Shared Function ZeroIfNull(ByVal Value As Object) As Object
            Return If(IsNullValue(Value), 0D, Value)
        End Function

        Public Shared Function FalseIfNull(ByVal Value As Object) As Boolean
            Return Not IsNullValue(Value) AndAlso CBool(Value)
        End Function

        Public Shared Function NullIfNothing(ByVal Value As Object) As Object
            Return If(Value Is Nothing, DBNull.Value, Value)
        End Function

        ''' <summary>
        ''' SQL's NULLIF: DBNull when the value equals NullValue, else the value.
        ''' </summary>
        Public Shared Function NullIf(ByVal Value As Object, ByVal NullValue As Object) As Object
            If IsNullValue(Value) OrElse Object.Equals(Value, NullValue) OrElse (TypeOf Value Is String AndAlso TypeOf NullValue Is String AndAlso CStr(Value) = CStr(NullValue)) Then Return DBNull.Value
            Return Value
        End Function

        ''' <summary>
        ''' ThenValue when the value is null or equals OrValue, else the value.
        ''' </summary>
        Public Shared Function IfNullOr(Of T)(ByVal Value As Object, ByVal OrValue As T, ByVal ThenValue As T) As T
            If IsNullValue(Value) Then Return ThenValue
            Dim Typed As T = CType(Value, T)
            Return If(EqualityComparer(Of T).Default.Equals(Typed, OrValue), ThenValue, Typed)
        End Function

        Public Shared Function ValueOrDefault(ByVal Data As ADODB.Recordset, ByVal FieldName As String, ByVal DefaultValue As Object) As Object
            If Data Is Nothing OrElse Data.EOF OrElse Data.BOF Then Return DefaultValue
            Return DefaultIfNull(Data.Fields(FieldName).Value, DefaultValue)
        End Function

#End Region

#Region "GUIDs"

        ''' <summary>
        ''' A new GUID in the database's text form, braced and upper case.
        ''' </summary>
        Public Shared Function GetGUID() As String
            Return UCase(Guid.NewGuid().ToString("B"))
        End Function

        Public Shared Function IsGUID(ByVal Value As String) As Boolean
            Dim G As Guid
            Return Value IsNot Nothing AndAlso Guid.TryParse(Value, G)
        End Function

        ''' <summary>
        ''' A GUID value (Guid or text) in the database's text form; DBNull for a null or empty value.
        ''' </summary>
        Public Shared Function DBGUIDToString(ByVal Value As Object) As Object
            Dim G As Guid
            If TypeOf Value Is String AndAlso Guid.TryParse(CStr(Value), G) Then Return ToAdodbGuid(G)
            Return ToAdodbGuid(Value)
        End Function

        ''' <summary>
        ''' GUID text as the Guid a parameter takes; DBNull for a null or empty value.
        ''' </summary>
        Public Shared Function StringToDBGUID(ByVal Value As Object) As Object
            Return ToAdoDotNetGuid(Value)
        End Function

#End Region

#Region "Text"

        Public Shared Function QuotedText(ByVal Value As String, Optional ByVal QuoteCharacter As String = """", Optional ByVal DoubleApostrophes As Boolean = False, Optional ByVal TrailingComma As Boolean = False) As String
            Return ObjectExtensions.QuotedText(Value, QuoteCharacter, DoubleApostrophes, TrailingComma)
        End Function

        Public Shared Function DBQuote(ByVal Value As String, Optional ByVal DoubleApostrophes As Boolean = False) As String
            Return ObjectExtensions.DBQuote(Value, DoubleApostrophes)
        End Function

        Public Shared Function IsIn(Of T)(ByVal Value As T, ByVal ParamArray CheckList As T()) As Boolean
            Return ObjectExtensions.IsIn(Value, CheckList)
        End Function

        ''' <summary>
        ''' Text for a quoted SQL literal: apostrophes doubled.
        ''' </summary>
        Public Shared Function PrepLIKEString(ByVal Value As Object) As String
            Return CStr2(Value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Text for a LIKE pattern with ESCAPE '^': the wildcards and the escape character are
        ''' escaped, apostrophes doubled.
        ''' </summary>
        Public Shared Function PrepLIKEStringEscape(ByVal Value As Object) As String
            Dim Text As String = CStr2(Value).Replace("^", "^^")
            For Each Wildcard As String In {"%", "_", "["}
                Text = Text.Replace(Wildcard, "^" & Wildcard)
            Next
            Return Text.Replace("'", "''")
        End Function

        Public Shared Function String_IsEqual(ByVal Value1 As String, ByVal Value2 As String, ByVal Compare As CompareMethod) As Boolean
            Return StrComp(If(Value1, ""), If(Value2, ""), Compare) = 0
        End Function

        ''' <summary>
        ''' Compares text with its runs of digits taken as numbers, so "A2" sorts before "A10".
        ''' </summary>
        Public Shared Function NaturalStringComparison(ByVal X As String, ByVal Y As String) As Integer
            Dim PartsX As String() = Text.RegularExpressions.Regex.Split(If(X, ""), "(\d+)")
            Dim PartsY As String() = Text.RegularExpressions.Regex.Split(If(Y, ""), "(\d+)")
            For I As Integer = 0 To Math.Min(PartsX.Length, PartsY.Length) - 1
                Dim Result As Integer
                Dim NX, NY As Decimal
                If I Mod 2 = 1 AndAlso Decimal.TryParse(PartsX(I), NX) AndAlso Decimal.TryParse(PartsY(I), NY) Then
                    Result = NX.CompareTo(NY)
                Else
                    Result = String.Compare(PartsX(I), PartsY(I), StringComparison.CurrentCultureIgnoreCase)
                End If
                If Result <> 0 Then Return Result
            Next
            Return PartsX.Length.CompareTo(PartsY.Length)
        End Function

        Public Shared Function EscapeURL(ByVal Value As Object) As String
            Return Uri.EscapeDataString(CStr2(Value))
        End Function

        ''' <summary>
        ''' The messages of the exception and of each inner exception, joined by Separator.
        ''' </summary>
        Public Shared Function GetAllExceptionMessages(ByVal Ex As Exception, ByVal Separator As String) As String
            Dim Messages As New List(Of String)
            While Ex IsNot Nothing
                Messages.Add(Ex.Message)
                Ex = Ex.InnerException
            End While
            Return String.Join(Separator, Messages)
        End Function

#End Region

#Region "Dates"

        ''' <summary>
        ''' Parses with the format when one is given (a format ending in a literal Z reads UTC),
        ''' else with the culture's own date forms.
        ''' </summary>
        Public Shared Function TryParseDate(ByVal Value As String, ByVal Format As String, ByVal Culture As CultureInfo, ByRef Result As Date) As Boolean
            If Value Is Nothing Then Return False
            If Format <> "" Then
                Dim Styles As DateTimeStyles = If(Format.EndsWith("'Z'") OrElse Format = "u", DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, DateTimeStyles.None)
                Return Date.TryParseExact(Value.Trim(), Format, Culture, Styles, Result)
            End If
            Return Date.TryParse(Value.Trim(), Culture, DateTimeStyles.None, Result)
        End Function

        ''' <summary>
        ''' Formats that mark the time as UTC ("u", or a literal Z) are given the time in UTC.
        ''' </summary>
        Public Shared Function FormatDate(ByVal Value As Date, ByVal Format As String, ByVal Culture As CultureInfo) As String
            If Format = "u" OrElse Format.EndsWith("'Z'") Then Value = Value.ToUniversalTime()
            Return Value.ToString(Format, Culture)
        End Function

#End Region

#Region "Files, XML and passwords"

        ''' <summary>
        ''' One value of an INI file; "" when the file, section or key is missing.
        ''' </summary>
        Public Shared Function GetINIString(ByVal Filepath As String, ByVal Section As String, ByVal Key As String) As String
            Dim Lines As List(Of String()) = Nothing
            If Not ApplicationConfiguration.LoadINItoDictionary(Filepath).TryGetValue("[" & Section & "]", Lines) Then Return ""
            Dim Line As String() = Lines.FirstOrDefault(Function(L) String.Equals(L(0), Key, StringComparison.OrdinalIgnoreCase))
            Return If(Line Is Nothing, "", Line(1))
        End Function

        ''' <summary>
        ''' The text of the first node the XPath selects; "" when there is none.
        ''' </summary>
        Public Shared Function GetXPathValue(ByVal Navigator As XPathNavigator, ByVal XPath As String, ByVal Namespaces As IXmlNamespaceResolver) As String
            Dim Node As XPathNavigator = If(Namespaces Is Nothing, Navigator.SelectSingleNode(XPath), Navigator.SelectSingleNode(XPath, Namespaces))
            Return If(Node Is Nothing, "", Node.Value)
        End Function

        Public Shared Function XPathElementExists(ByVal Navigator As XPathNavigator, ByVal XPath As String, ByVal Namespaces As IXmlNamespaceResolver) As Boolean
            Return XPathElementCount(Navigator, XPath, Namespaces) > 0
        End Function

        Public Shared Function XPathElementCount(ByVal Navigator As XPathNavigator, ByVal XPath As String, ByVal Namespaces As IXmlNamespaceResolver) As Integer
            Return If(Namespaces Is Nothing, Navigator.Select(XPath), Navigator.Select(XPath, Namespaces)).Count
        End Function

        ''' <summary>
        ''' The UTF-8 text encrypted with MD5Crypt under the key, in base 64.
        ''' </summary>
        Public Shared Function EncryptPassword(ByVal Value As String, ByVal Key As String) As String
            If Value = "" Then Return ""
            Return MD5Crypt.Encrypt(Text.Encoding.ASCII.GetBytes(Key), Text.Encoding.UTF8.GetBytes(Value))
        End Function

        Public Shared Function DecryptPassword(ByVal Value As String, ByVal Key As String) As String
            If Value = "" Then Return ""
            Return Text.Encoding.UTF8.GetString(MD5Crypt.DecryptAsBinary(Text.Encoding.ASCII.GetBytes(Key), Value))
        End Function

#End Region

    End Class

End Namespace
