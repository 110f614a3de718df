' Provides string and ADODB field formatting helpers for EDI documents. The AsEDI functions return
' "" for database nulls. The AsNCR functions build on them to give fixed-width output:
' blank-padded dates and times, truncated decimals, and numbers scaled to implied decimals.
' EDIKeyedItem reads "Key: value" lines out of a multi-line text block.
Imports System.Runtime.CompilerServices

Namespace ACCTivateApp.ACCTivate.EDI.EDIExtensions
Public Module Extensions

    <Extension()>
    Public Function EDIKeyedItem(This As String,
                                 Key As String) As String
        ' A leading newline lets a key on the very first line match, since every key is looked for
        ' as newline plus key.
        This = vbCrLf & This
        If Not Key.StartsWith(vbCrLf) Then Key = vbCrLf & Key
        ' "ShipTo" is matched as a whole line start "ShipTo:". Example: "A: 1" and "ShipTo: X9" on
        ' two lines give "X9", with the leading space trimmed and the text cut at the next
        ' newline.
        If Not Key.EndsWith(":") Then Key &= ":"
        Return This.SplitAt(Key, False, False, True).RightHalf.SplitAt(Environment.NewLine, False, False, True).LeftHalf.TrimStart()
    End Function


    <Extension()>
    Public Function EDIStripNewlines(This As String) As String
        ' Each line break style becomes one space, so CR LF turns into a single space rather than
        ' two.
        Return This.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function


    <Extension()>
    Public Function DetailsToString(This As List(Of WHShipAdvice.Details945),
                                    Optional Separator As String = vbCrLf) As String
        ' The result starts with a header line, and every detail, including the last, is followed
        ' by the separator.
        Dim Result As String = "m_Details Contents:" & Environment.NewLine
        For Each Detail As WHShipAdvice.Details945 In This
            Result = Result & Detail.ToString(False) & Separator
        Next
        Return Result
    End Function


    <CLSCompliant(False)>
    <Extension()>
    Public Function AsNCRDate(This As ADODB.Field,
                              Optional ShortDate As Boolean = False) As String
        ' Null dates become blanks of the same width: 6 spaces for yyMMdd, 8 for yyyyMMdd.
        Return This.AsEDIDateString(ShortDate).IfEmpty(New String(" "c, If(ShortDate, 6, 8)))
    End Function


    <CLSCompliant(False)>
    <Extension()>
    Public Function AsNCRDecimal(This As ADODB.Field,
                                 MaxLength As Short) As String
        ' Truncates, with no rounding: 123.45 with MaxLength 5 gives "123.4".
        Return This.AsEDINumberString.VBLeft(MaxLength)
    End Function


    <CLSCompliant(False)>
    <Extension()>
    Public Function AsNCRNumeric(This As ADODB.Field,
                                 ImplicitDecimals As Short) As String
        ' Moves the decimal point right by ImplicitDecimals and rounds: 12.34 with 2 gives 1234,
        ' and 1.5 with 1 gives 15.
        Return CStr(Math.Round(Convert.ToDouble(CDec2(This.Value, Decimal.Zero)) * 10 ^ ImplicitDecimals)).TrimNumber
    End Function


    <CLSCompliant(False)>
    <Extension()>
    Public Function AsNCRTime(This As ADODB.Field,
                              Optional ShortTime As Boolean = False) As String
        ' Null times become 4 or 6 spaces, matching HHmm or HHmmss.
        Return This.AsEDITimeString(ShortTime).IfEmpty(New String(" "c, If(ShortTime, 4, 6)))
    End Function


    <CLSCompliant(False)>
    <Extension()>
    Public Function AsEDIDateString(This As ADODB.Field,
                                    Optional ShortDate As Boolean = False) As String
        If IsDBNull(This.Value) Then
            Return ""
        Else
            Dim Value As Date = CDate(This.Value)
            Return Value.ToString(If(ShortDate, "yyMMdd", "yyyyMMdd"))
        End If
    End Function


    <CLSCompliant(False)>
    <Extension()>
    Public Function AsEDINumberString(This As ADODB.Field) As String
        If IsDBNull(This.Value) Then
            Return ""
        Else
            ' Drops trailing zeros and keeps up to 8 decimals, so 2.50 gives "2.5" and 3.000 gives
            ' "3".
            Return CDec(This.Value).ToString("0.########")
        End If
    End Function


    <CLSCompliant(False)>
    <Extension()>
    Public Function AsEDIDecimalString(This As ADODB.Field,
                                       NumberOfDecimals As Integer) As String
        If IsDBNull(This.Value) Then
            Return ""
        Else
            ' Fixed decimal places: 2.5 with 2 gives "2.50".
            Return CDec(This.Value).ToString("f" & NumberOfDecimals.ToString)
        End If
    End Function


    <CLSCompliant(False)>
    <Extension()>
    Public Function AsEDITimeString(This As ADODB.Field,
                                    Optional ShortTime As Boolean = False) As String
        If IsDBNull(This.Value) Then
            Return ""
        Else
            Dim Value As Date = CDate(This.Value)
            Return Value.ToString(If(ShortTime, "HHmm", "HHmmss"))
        End If
    End Function

End Module
End Namespace
