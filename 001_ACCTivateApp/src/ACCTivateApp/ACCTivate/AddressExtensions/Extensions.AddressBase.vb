' String and flag helpers used when parsing and checking address text: character-class tests,
' phone, street-word, line-count and email heuristics, and comma/space trimming. Each function is
' independent and pure except IsValidEmailAddress, which turns any internal error into a
' user-facing warning exception. IsPhoneNumber calls itself on the part before an extension marker
' and relies on IsDigits for the part after it.
Imports System.Runtime.CompilerServices

Namespace ACCTivateApp.ACCTivate.AddressExtensions
Public Module Extensions

    <Extension>
    Public Function ContainsAny(This As String, ParamArray CheckList As String()) As Boolean

        For Each Part As String In CheckList
            ' Stops at the first match; if no entry matches, or CheckList is empty, the function
            ' falls off the end and returns the Boolean default, False.
            If This.ContainsThis(Part, True) Then Return True
        Next

    End Function

    <Extension>
    Function Value(This As AddressBase.FlagEnum) As Integer

        ' The flag's ordinal is treated as a bit position, so ordinal 3 gives 2^3 = 8. The power
        ' is a Double that is converted back to Integer on return.
        Return 2 ^ This

    End Function

    <Extension>
    Public Function IsAlpha(This As String) As Boolean

        ' Starts True, so an empty string counts as alpha, as does any string with punctuation but
        ' no 0-9 character.
        IsAlpha = True
        For ResultCount As Integer = 0 To This.Length - 1
            IsAlpha = IsAlpha AndAlso (This.Substring(ResultCount, 1) Like "[0-9]").IsFalse
        Next

    End Function

    <Extension>
    Public Function IsAlphaAndNumeric(This As String) As Boolean

        Dim Found As Integer = 0

        For Each c As Char In This.ToCharArray
            If Char.IsDigit(c) Then
                ' Bit 1 records that a digit was seen and bit 2 that a non-digit was seen. For
                ' example, "a1" ends with 3 and passes, while "12" ends with 1 and fails.
                Found = Found Or &B1
            Else
                Found = Found Or &B10
            End If
        Next

        Return Found = &B11

    End Function

    <Extension>
    Public Function IsDigits(This As String) As Boolean

        ' Starts True, so an empty string reports as all digits.
        IsDigits = True
        For Each c As Char In This.ToCharArray
            IsDigits = IsDigits AndAlso Char.IsDigit(c)
        Next

    End Function

    <Extension>
    Public Function IsPhoneNumber(This As String) As Boolean

        Dim FoundExtension As String = ""

        ' The length test and the extension split below both work on this reduced string, not on
        ' the caller's original text.
        This = This.RemoveAll(" -()")

        If This.IsDigits Then
            Return Common.IsIn(This.Length, 7, 10, 11)  'Standard phone numbers with (e.g., 503-555-1212), without (e.g., 5555-1212) area codes.
        End If

        ' The longer markers are tested first because "ext" and "x" also occur inside "extension";
        ' testing "x" first would split "ext1234" as "ext"/"1234"-style pieces wrongly.
        If This.ContainsThis("extension", True) = True Then
            FoundExtension = "extension"
        ElseIf This.ContainsThis("ext", True) = True Then
            FoundExtension = "ext"
        ElseIf This.ContainsThis("x", True) = True Then
            FoundExtension = "x"
        End If

        If FoundExtension.IsNotEmpty Then
            With This.SplitAt(FoundExtension, False, False, True)
                ' The part before the marker must itself pass the full phone check, recursively.
                ' The part after it must be all digits, so "5551212x42" passes.
                If .LeftHalf.IsPhoneNumber AndAlso .RightHalf.IsDigits Then
                    Return True
                End If
            End With
        End If

        Return False

    End Function

    <Extension>
    Public Function IsStreetIdentifier(Value As String) As Boolean

        ' Commas and periods are dropped first, so "St." and "st," both match "st".
        Return Value.RemoveAll(",.").IsIn("rd", "road", "st", "street", "ave", "avenue", "apt", "apartment", "apartado", "ste", "suite", "flr", "floor", "ln", "lane", "dr", "drive", "pl", "place", "blvd", "boulevard")

    End Function

    <Extension>
    Public Function IsTooManyLines(This As String) As Boolean

        ' Line breaks at both ends are trimmed before counting, so trailing blank lines don't
        ' count. Five or more inner breaks, which means six or more lines, count as too many.
        Return This.TrimCharacters(vbCrLf, True, True, True, True).CountOf(vbCrLf, True) > 4

    End Function

    <Extension>
    Public Function IsValidEmailAddress(This As String) As Boolean

        Try
            If This.IsEmpty Then
                Return False
            Else
                Return This.Contains("@") AndAlso This.Contains(".") AndAlso
                    This.Contains(" ").IsFalse AndAlso
                    This.StartsWithThis("@", True).IsFalse AndAlso
                    This.StartsWithThis(".", True).IsFalse AndAlso
                    This.EndsWithThis(".", True).IsFalse AndAlso
                    (This.LastIndexOf("."c) - This.IndexOf("@"c)) > 1 AndAlso
                    This.CountOf("@", True) = 1 AndAlso
                    ((This.Length - This.LastIndexOf(".")) >= 3) AndAlso
                    This.Contains(".@").IsFalse AndAlso
                    This.Contains("..").IsFalse
            End If
        Catch ex As Exception
            ' Any exception raised during the checks, for example a Nothing input reaching a
            ' member call, is reported as a warning naming the quoted input rather than as a raw
            ' error.
            Throw New ACCTivateWarningException("{0} does not appear to be a valid email address.".FormatWith(This.QuotedText("""", False, False)))
        End Try

    End Function

    <Extension>
    Public Function TrimCommaSpace(This As String) As String
        ' Removes commas and spaces from the ends, so ", Portland, " becomes "Portland".
        Return This.TrimCharacters(", ", True, True, True, True)
    End Function

End Module
End Namespace
