Namespace ACCTivateApp.ACCTivate
''' <summary>
''' The constructor parses a message file once into a header dictionary and a body string, and every
''' property reads only from those two fields.
''' </summary>
Public Class MimeMessage : Implements ACCTivateAppInterfaces.IReadonlyEmailMessage

#Region "Private Class Variables"

    Private Enum States As Integer
        InHeader = 0
        InBody = 1
    End Enum

    ''' <summary>
    ''' Keys are the first word of each header line, colon included (for example "Subject:"). They
    ''' are matched without regard to case, and a repeated header overwrites the earlier one.
    ''' </summary>
    Private m_Headers As Dictionary(Of String, String)
    Private m_Body As String

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Maps X-Priority to three levels: 1-2 give 2, 3-4 give 1, 5 gives 0, and a missing or other
    ''' value gives 1. Val reads only the leading number, so "1 (Highest)" counts as 1.
    ''' </summary>
    Public ReadOnly Property Importance As Integer _
        Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.Importance
        Get
            Dim Priority As Integer = 0
            If m_Headers.ContainsKey("X-Priority:") Then Priority = CInt(Val(m_Headers("X-Priority:")))
            Select Case Priority
                Case 1, 2 : Return 2
                Case 3, 4 : Return 1
                Case 5 : Return 0
                Case Else : Return 1
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Without a Date header this returns the current time. A header that ParseRFC822Date cannot
    ''' read yields the default Date value.
    ''' </summary>
    Public ReadOnly Property DateSent As Date Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.DateSent
        Get
            If m_Headers.ContainsKey("Date:") Then
                Return ParseRFC822Date(m_Headers("Date:"))
            Else
                Return Now
            End If
        End Get
    End Property

    ''' <summary>
    ''' A missing header reads as an empty string rather than raising a key error.
    ''' </summary>
    Private Function GetHeaderValue(ByVal Key As String) As String
        If m_Headers.ContainsKey(Key) = True Then Return m_Headers(Key)
        Return ""
    End Function

    Public ReadOnly Property Subject As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.Subject
        Get
            Return GetHeaderValue("Subject:")
        End Get
    End Property

    Public ReadOnly Property FromLine As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.FromLine
        Get
            Return GetHeaderValue("From:")
        End Get
    End Property

    Public ReadOnly Property ToLine As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.ToLine
        Get
            Return GetHeaderValue("To:")
        End Get
    End Property

    Public ReadOnly Property CcLine As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.CcLine
        Get
            Return GetHeaderValue("Cc:")
        End Get
    End Property

    Public ReadOnly Property BccLine As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.BccLine
        Get
            Return GetHeaderValue("Bcc:")
        End Get
    End Property

    Public ReadOnly Property Body As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.Body
        Get
            Return m_Body
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Reads the file as UTF-8 line by line. Header lines are collected until the first blank line.
    ''' The first body line then fixes the content type once, and after that only text/plain lines
    ''' are gathered into the body.
    ''' </summary>
    Public Sub New(ByVal MessagePath As String)

        Dim HeaderLine As String
        Dim State As States
        Dim ContentParts As Object
        Dim LastHeaderKey As String = ""
        Dim ContentType As String = ""
        Dim BoundaryPos As Integer
        Dim BoundaryValue As String = ""
        Dim Base64Encoded As Boolean
        Dim Body As New System.Text.StringBuilder

        m_Headers = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        m_Body = ""

        Using mimestream As New System.IO.StreamReader(MessagePath, System.Text.Encoding.UTF8)
            State = States.InHeader
            While mimestream.EndOfStream = False
                HeaderLine = mimestream.ReadLine
                Select Case State
                    Case States.InHeader
                        ' A line holding only whitespace also ends the header block.
                        If Trim(HeaderLine) = "" Then
                            State = States.InBody
                        ElseIf Left(HeaderLine, 1) = " " Or Left(HeaderLine, 1) = vbTab Then
                            If LastHeaderKey <> "" Then
                                m_Headers(LastHeaderKey) = m_Headers(LastHeaderKey) & " " & EmailLTrim(HeaderLine)
                            End If
                        Else
                            ' The line is split at the first space only. "Subject: Hi there"
                            ' stores "Hi there" under "Subject:", and a line with no space stores
                            ' an empty value under the whole line.
                            ContentParts = Split(HeaderLine, " ", 2)
                            LastHeaderKey = CStr(ContentParts(0))
                            If UBound(ContentParts) = 1 Then m_Headers(LastHeaderKey) = CStr(ContentParts(1)) Else m_Headers(LastHeaderKey) = ""
                        End If

                    Case States.InBody
                        ' An empty ContentType means the content type has not been decided yet;
                        ' once it is set, later body lines skip this block.
                        If ContentType = "" Then
                            If GetHeaderValue("Content-Type:") <> "" Then
                                ContentParts = Split(m_Headers("Content-Type:"), ";", 2)
                                If Common.String_Contains(CStr(ContentParts(0)), "multipart", CompareMethod.Text) Then
                                    ' The boundary is the text after "boundary=" with quotes
                                    ' removed and "--" prepended, which matches how part delimiter
                                    ' lines begin.
                                    BoundaryPos = InStr(1, CStr(ContentParts(1)), "boundary=", CompareMethod.Text)
                                    If BoundaryPos > 0 Then
                                        BoundaryValue = "--" & Replace(Mid(CStr(ContentParts(1)), BoundaryPos + 9), """", "")
                                    End If
                                    ' Lines are skipped until the first part whose header starts
                                    ' "Content-Type: text/plain;". Any "boundary=" seen on the way
                                    ' replaces the stored boundary, so a nested multipart's
                                    ' boundary wins. Skipped lines never reach the body.
                                    Do While mimestream.EndOfStream = False And Common.String_BeginsWith(HeaderLine, "Content-Type: text/plain;", CompareMethod.Text) = False
                                        BoundaryPos = InStr(1, HeaderLine, "boundary=", CompareMethod.Text)
                                        If BoundaryPos > 0 Then
                                            BoundaryValue = "--" & Replace(Mid(HeaderLine, BoundaryPos + 9), """", "")
                                        End If
                                        HeaderLine = mimestream.ReadLine
                                    Loop
                                    ' This reads the text part's own headers up to their blank
                                    ' line, noting base64 encoding, and then steps to the first
                                    ' content line. If the stream ends first, ContentType stays
                                    ' empty and the body remains empty.
                                    If mimestream.EndOfStream = False Then
                                        Do Until HeaderLine = "" Or mimestream.EndOfStream
                                            If Common.String_Contains(HeaderLine, "Content-Transfer-Encoding: base64", CompareMethod.Text) Then Base64Encoded = True
                                            HeaderLine = mimestream.ReadLine
                                        Loop
                                        If mimestream.EndOfStream = False Then
                                            HeaderLine = mimestream.ReadLine
                                        End If
                                        ContentType = "text/plain"
                                    End If
                                Else
                                    ' For a single-part message, only a media type of exactly
                                    ' "text/plain" collects lines; any other type, such as
                                    ' text/html, leaves the body empty.
                                    ContentType = CStr(ContentParts(0))
                                    If Common.String_Contains(GetHeaderValue("Content-Transfer-Encoding:"), "base64", CompareMethod.Text) Then Base64Encoded = True
                                End If
                            Else
                                ' With no Content-Type header, the body is treated as plain text.
                                ContentType = "text/plain"
                            End If
                        End If

                        If ContentType = "text/plain" Then
                            ' The first line starting with the boundary, including the closing
                            ' "--boundary--" line, ends parsing, so only the first text part is
                            ' kept.
                            If BoundaryValue <> "" And Common.String_BeginsWith(HeaderLine, BoundaryValue, CompareMethod.Text) Then Exit While
                            ' Base64 lines are joined without line breaks so the whole body
                            ' decodes as a single string.
                            If Base64Encoded = True And HeaderLine <> "" Then
                                Body.Append(HeaderLine)
                            Else
                                Body.AppendLine(HeaderLine)
                            End If
                        End If
                End Select
            End While
        End Using

        If Base64Encoded = True Then
            m_Body = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Body.ToString))
        Else
            m_Body = Body.ToString
        End If

    End Sub

    ''' <summary>
    ''' Strips leading spaces and tabs, scanning no further than the last space or tab in the
    ''' string. "\t  a b" returns "a b", a string of only whitespace returns "", and a string with
    ''' no whitespace is returned unchanged.
    ''' </summary>
    Private Function EmailLTrim(ByVal s As String) As String

        Dim Pos As Integer
        Dim LastTabPos As Integer = InStrRev(s, vbTab)
        Dim LastSpacePos As Integer = InStrRev(s, " ")
        If LastSpacePos > LastTabPos Then LastTabPos = LastSpacePos
        If LastTabPos = 0 Then Return s
        For Pos = 1 To LastTabPos
            Select Case Mid(s, Pos, 1)
                Case " ", vbTab
                Case Else : Exit For
            End Select
        Next
        Return Mid(s, Pos)

    End Function

    ''' <summary>
    ''' Splits the string into up to seven whitespace-separated words, drops a leading "Day," word,
    ''' and reads day, month, year, time and zone in that order. Any invalid field exits early with
    ''' the default Date. An impossible date such as 31 Feb throws from the Date constructor
    ''' instead.
    ''' </summary>
    Public Function ParseRFC822Date(ByVal d As String) As Date

        Dim w(6) As String
        Dim wn As Integer
        Dim InSpace As Boolean
        Dim WordStart As Integer
        Dim xd
        Dim dd As Integer
        Dim mm As Integer
        Dim yyyy As Integer
        Dim hh As Integer
        Dim nn As Integer
        Dim tz As Integer
        Dim ss As Integer
        Dim dt As Date
        Dim i As Integer
        Dim l As Integer
        Dim c As String

        ' The added trailing space guarantees the last word is closed inside the loop.
        d = d & " "
        l = Len(d)
        WordStart = 1
        c = Mid(d, 1, 1)
        InSpace = ((c = " ") Or (c = vbTab))
        For i = 1 To l + 1
            c = Mid(d, i, 1)
            If (InSpace = True) And (c <> " ") And (c <> vbTab) Then
                InSpace = False
                WordStart = i
            ElseIf (InSpace = False) And ((c = " ") Or (c = vbTab)) Then
                InSpace = True
                ' The seventh word takes the rest of the string, less the added trailing space.
                If wn = 6 Then
                    w(wn) = Mid(d, WordStart, l - WordStart)
                    Exit For
                Else
                    w(wn) = Mid(d, WordStart, i - WordStart)
                    wn = wn + 1
                End If
            End If
        Next

        If IsDayName(w(0)) = True Then
            For i = 0 To 5
                w(i) = w(i + 1)
            Next
        End If

        If IsNumeric(w(0)) = False Then Exit Function
        dd = Val(w(0))
        If (dd < 1) Or (dd > 31) Then Exit Function

        mm = GetMonth(w(1))
        If mm = 0 Then Exit Function

        ' Two-digit years are windowed: "07" becomes 2007 and "98" becomes 1998. Years of 1000 or
        ' more are kept as written.
        yyyy = Val(w(2))
        If yyyy = 0 Then Exit Function
        If yyyy <= 49 Then
            yyyy = yyyy + 2000
        ElseIf yyyy < 1000 Then
            yyyy = yyyy + 1900
        End If

        ' Time must be H:MM, HH:MM or HH:MM:SS; "9:05" is padded to "09:05", and missing seconds
        ' stay 0.
        xd = Split(w(3), ":")
        If (UBound(xd) < 1) Or (UBound(xd) > 2) Then Exit Function

        If Len(xd(0)) = 1 Then xd(0) = "0" & xd(0)
        If (Not (Len(xd(0)) = 2)) Or (Not (Len(xd(1)) = 2)) Or (Not (IsNumeric(xd(0)))) Or (Not (IsNumeric(xd(1)))) Then Exit Function
        hh = Val(xd(0))
        nn = Val(xd(1))
        If UBound(xd) = 2 Then
            If (Not (Len(xd(2)) = 2)) Or (Not (IsNumeric(xd(2)))) Then Exit Function
            ss = Val(xd(2))
        End If

        ' A numeric offset becomes signed minutes: "-0530" gives -(5*60 + 30) = -330. Named US
        ' zones map to fixed offsets, and an unknown zone counts as UTC.
        If ((Len(w(4)) = 5)) And ((Left(w(4), 1) = "+") Or (Left(w(4), 1) = "-")) And IsNumeric(Mid(w(4), 2)) Then
            tz = (Val(Mid(w(4), 2, 2)) * 60 + Val(Right(w(4), 2))) * IIf(Left(w(4), 1) = "-", -1, 1)
        Else
            Select Case w(4)
                Case Is = "UT", "GMT" : tz = 0
                Case Is = "EST" : tz = -300
                Case Is = "EDT" : tz = -240
                Case Is = "CST" : tz = -360
                Case Is = "CDT" : tz = -300
                Case Is = "MST" : tz = -420
                Case Is = "MDT" : tz = -360
                Case Is = "PST" : tz = -480
                Case Is = "PDT" : tz = -420
                Case Else : tz = 0
            End Select
        End If

        ' Subtracting the offset converts the wall-clock time to UTC: 10:00 -0500 becomes 15:00.
        ' ToLocalTime treats the resulting unspecified-kind value as UTC.
        dt = New Date(yyyy, mm, dd, hh, nn, ss)
        dt = dt.AddMinutes(0 - tz)
        Return dt.ToLocalTime

    End Function

    ''' <summary>
    ''' Only a three-letter day name followed by a comma, such as "Tue,", is recognised, ignoring
    ''' case. A day name without the comma stays in place and fails the numeric day check.
    ''' </summary>
    Private Function IsDayName(ByVal s As String) As Boolean

        Dim DayNames() As String = New String() {"Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Sun"}
        Dim i As Integer

        If (Not (Len(s) = 4)) Or (Not (Right(s, 1) = ",")) Then Exit Function
        s = Left(s, 3)
        For i = 0 To 6
            If StrComp(s, DayNames(i), vbTextCompare) = 0 Then Return True
        Next

    End Function

    ''' <summary>
    ''' Returns 1-12 for a three-letter month abbreviation, ignoring case, and 0 for anything else.
    ''' </summary>
    Private Function GetMonth(ByVal s As String) As Integer

        Dim MonthNames() As String = New String() {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
        Dim i As Integer

        If Len(s) <> 3 Then Exit Function
        For i = 0 To 11
            If StrComp(s, MonthNames(i), vbTextCompare) = 0 Then Return i + 1
        Next

    End Function

End Class
End Namespace
