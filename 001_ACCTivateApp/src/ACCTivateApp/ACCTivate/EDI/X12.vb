' Reads and writes X12 interchange files at the separator level, without interpreting message
' content. For reading, OpenForReading loads the whole file into a string, parses the ISA header
' to learn the element separator, segment terminator and header values, and then GetNextLine walks
' the segments with a 1-based character pointer. For writing, calls must come in order:
' OpenX12File writes ISA, then StartGroup, StartTransaction, the body lines through WriteLine,
' EndTransaction and EndGroup, and finally CloseX12File writes IEA. The group, transaction and
' segment counters shared by these methods supply the control counts in GE, SE and IEA.
Namespace ACCTivateApp.ACCTivate.EDI
    Class X12
        '  Implements a simple X12 encoder/decoder
        '   This is a low level format.  This should allow uniform treatment of any X12 text file,
        '      decoding prior to correctly parsing any messages.  This does not ensure that
        '      the initial understanding of the X12 file is absolutely correct, simply that it
        '      is a well formed file.

#Region "Constants"

        ''' <summary>
        ''' Five-digit ISA version codes. The code parses them as integers and compares them with
        ''' 401, so "00401" becomes 401. Appending "0" gives the GS version, so "00401" becomes
        ''' "004010".
        ''' </summary>
        Public Const VERSION_3020 As String = "00302"
        Public Const VERSION_3070 As String = "00307"
        Public Const VERSION_4010 As String = "00401"
        Public Const VERSION_4030 As String = "00403"
        Public Const VERSION_4060 As String = "00406"
        Public Const VERSION_5030 As String = "00503"

#End Region
#Region "Member Variables"
        '  Document level encoding elements
        Protected m_ElementSeparator As String = "*"
        ''' <summary>
        ''' Writing uses these defaults unless OpenX12File is given others. Reading replaces them
        ''' with the characters found in the ISA header.
        ''' </summary>
        Protected m_SegmentTerminator As String = "~"

        '  File Processing Variables
        Protected m_theFile As String
        ''' <summary>
        ''' m_theFile holds the whole trimmed file text and m_FileLen its length. All reading
        ''' positions are 1-based, to match Mid and InStr.
        ''' </summary>
        Protected m_FileLen As Integer

        '  ISA Related Variables
        ' --- Optional Content
        Protected m_AuthInfoQualifier As String = "00"
        ''' <summary>
        ''' Ten spaces fill the fixed-width ISA authorization field when no value is set.
        ''' </summary>
        Protected m_AuthInfo As String = Space(10)
        Protected m_SecurityInfoQualifier As String = "00"
        Protected m_SecurityInfo As String = Space(10)
        Protected m_SenderIIDQualifier As String
        Protected m_SenderID As String
        Protected m_ReceiverIIDQualifier As String
        Protected m_ReceiverID As String
        Protected m_InterchangeDate As String
        Protected m_InterchangeTime As String    'HHMM
        ''' <summary>
        ''' The ISA position after the time holds this ID only for versions up to 401. Later
        ''' versions put the repetition separator there.
        ''' </summary>
        Protected m_InterchangeStandardsID As String = "U"   'Defacto
        Protected m_RepetitionSeparator As String = ":"   'default
        Protected m_InterchangeControlVersion As String
        Protected m_InterchangeControlNumber As Integer
        Protected m_VersionReleaseIndustryID As String
        Protected m_AckRequired As String
        Protected m_UsageIndicator As String
        Protected m_ComponentSeparator As String

        '  Information used by the encoding functions
        Protected m_FilePointer As Integer
        ''' <summary>
        ''' A value of 0 means no file is open, and CloseX12File then does nothing.
        ''' </summary>
        Protected m_FileNo As Short
        Protected m_ForRead As Boolean
        ''' <summary>
        ''' m_GroupNumber is the GS/GE control number. m_nGroups counts the groups reported in IEA.
        ''' m_TransactionNumber numbers the ST segments within a group. m_NumSegs counts the
        ''' segments written since ST.
        ''' </summary>
        Protected m_GroupNumber As Integer
        Protected m_nGroups As Short
        Protected m_TransactionNumber As Short
        Protected m_NumSegs As Short

        Protected m_SenderAppCode As String
        Protected m_ReceiverAppCode As String
        Protected m_bAppendNewLine As Boolean
#End Region
#Region "Interface Methods"

        Public Overridable Function OpenX12File(FileName As String, ForRead As Boolean,
                                     Optional ElementSeparator As String = "*",
                                     Optional SegmentTerminator As String = "~") As Boolean
            '  Opens File.  When reading, reads the first line and determines the file characteristics.

            m_FileNo = FreeFile()
            m_ForRead = ForRead

            ' OpenForReading opens and closes its own file number and leaves m_FileNo at 0. The
            ' separator arguments are ignored when reading.
            If ForRead Then
                '  Open the file for read;  read the first line; determine other file characteristics
                OpenForReading(FileName)
            Else
                ' The old file is removed first because a Binary open does not truncate, so a
                ' longer earlier file would leave trailing bytes. A failure, such as the file
                ' being absent, is ignored.
                Try
                    System.IO.File.Delete(FileName)
                Catch ex As Exception
                End Try

                m_ElementSeparator = ElementSeparator
                m_SegmentTerminator = SegmentTerminator
                FileOpen(m_FileNo, FileName, OpenMode.Binary, OpenAccess.Write)
                ' ISA bypasses WriteLine's filtering because its fields are fixed-width and
                ' space-padded, and its last element is the component separator itself, which the
                ' filter would strip. The eleventh field is the standards ID for versions up to
                ' 401 ("00401" gives "U") and the repetition separator after that ("00503" gives
                ' ":"). A control number of 42 becomes "000000042". Sender and receiver qualifiers
                ' and IDs must already be set, because Pad calls string methods on them.
                WriteLineUnfiltered({"ISA",
                            Pad(m_AuthInfoQualifier, 2),
                            Pad(m_AuthInfo, 10),
                            Pad(m_SecurityInfoQualifier, 2),
                            Pad(m_SecurityInfo, 10),
                            Pad(m_SenderIIDQualifier, 2),
                            Pad(m_SenderID, 15),
                            Pad(m_ReceiverIIDQualifier, 2),
                            Pad(m_ReceiverID, 15),
                            Pad(m_InterchangeDate, 6),
                            Pad(m_InterchangeTime, 4),
                            Pad(CStr(IIf(Integer.Parse(m_InterchangeControlVersion) <= 401, m_InterchangeStandardsID, m_RepetitionSeparator)), 1),
                            Pad(m_InterchangeControlVersion, 5),
                            Pad(CStr(m_InterchangeControlNumber), 9, True),
                            Left(m_AckRequired, 1),
                            Left(m_UsageIndicator, 1),
                            Left(m_ComponentSeparator, 1)
                                   })
                ' The group count restarts for the IEA written by CloseX12File.
                m_nGroups = 0
            End If

            Return True
        End Function

        Public Overridable Sub StartGroup(FunctionalCode As String)
            Dim DateFormat As String
            Dim TimeFormat As String

            ' Versions below 401 use a six-digit date and HHmm. So "00307" gives "yyMMdd", while
            ' "00401" already takes the eight-digit date and the longer time.
            If Integer.Parse(m_InterchangeControlVersion) < 401 Then
                DateFormat = "yyMMdd"
                TimeFormat = "HHmm"
            Else
                DateFormat = "yyyyMMdd"
                TimeFormat = "HHmmssff"
            End If
            WriteLine({"GS",
                FunctionalCode,
                Trim(m_SenderAppCode),
                Trim(m_ReceiverAppCode),
                DateTime.Now.ToString(DateFormat),
                DateTime.Now.ToString(TimeFormat),
                CStr(m_GroupNumber),
                "X",
                m_VersionReleaseIndustryID
                     })
            m_nGroups += 1
            ' ST control numbers restart at 1 in each group, and EndGroup derives the GE
            ' transaction count from this value.
            m_TransactionNumber = 1
        End Sub

        Public Overridable Function OpenForReading(FileName As String, Optional ByRef LineCount As Integer = -1) As Boolean
            '  Opens an existing file.  Reads first line and determines characteristics
            Dim g As String = ""
            Dim GN As String = ""

            m_FileNo = FreeFile()
            m_ForRead = True
            FileOpen(m_FileNo, FileName, OpenMode.Binary, OpenAccess.Read)
            m_FileLen = LOF(m_FileNo)
            ' Trimming ensures that "ISA" is the first text. The length is then recomputed,
            ' because all later positions refer to the trimmed string.
            m_theFile = InputString(m_FileNo, m_FileLen).Trim
            m_FileLen = Len(m_theFile)
            FileClose(m_FileNo)
            m_FileNo = 0

            If Left(m_theFile, 3) <> "ISA" Then
                Throw New X12FormatException($"OpenForReading: {FileName} not a valid X12 file: ISA not found, <{Left(m_theFile, 3)}> found")
            End If

            ' The fourth character, right after "ISA", defines the element separator. Parsing
            ' therefore starts at position 5.
            m_ElementSeparator = Mid(m_theFile, 4, 1)
            m_FilePointer = 5

            GetNextElement(m_AuthInfoQualifier)
            GetNextElement(m_AuthInfo)
            GetNextElement(m_SecurityInfoQualifier)
            GetNextElement(m_SecurityInfo)
            GetNextElement(m_SenderIIDQualifier)
            GetNextElement(m_SenderID)
            GetNextElement(m_ReceiverIIDQualifier)
            GetNextElement(m_ReceiverID)
            GetNextElement(m_InterchangeDate)
            GetNextElement(m_InterchangeTime)
            ' This field's meaning depends on the version, which is read next, so it is held in g
            ' until then.
            GetNextElement(g)
            GetNextElement(m_InterchangeControlVersion)
            ' For example, "00401" parses to 401 and g is kept as the standards ID. "00503" makes
            ' g the repetition separator.
            If Integer.Parse(m_InterchangeControlVersion) <= 401 Then
                m_InterchangeStandardsID = g
                m_RepetitionSeparator = ":"
            Else
                m_InterchangeStandardsID = "U"
                m_RepetitionSeparator = g
            End If
            m_VersionReleaseIndustryID = m_InterchangeControlVersion + "0"

            GetNextElement(GN)
            ' Val returns 0 for a non-numeric control number instead of throwing.
            m_InterchangeControlNumber = Val(GN)
            GetNextElement(m_AckRequired)
            GetNextElement(m_UsageIndicator)

            ' The last ISA element is a single character, so the character after it, at
            ' m_FilePointer + 1, is the segment terminator. It must be learned before reading that
            ' element, so that the element ends at the right place.
            m_SegmentTerminator = Mid(m_theFile, m_FilePointer + 1, 1)
            LineCount = m_theFile.CountOf(m_SegmentTerminator, True)

            ' This read ends at the terminator, returns 1 and skips any CR/LF. That leaves the
            ' pointer at the start of the next segment for GetNextLine.
            GetNextElement(m_ComponentSeparator)

            Return True
        End Function

        Public Overridable Function OpenForRawWriting(FileName As String, ForRead As Boolean, ElementSeparator As String, SegmentTerminator As String) As Boolean
            Dim ReturnValue As Boolean

            Return ReturnValue
        End Function

        Public Overridable Sub CloseX12File()
            '  Encodes closure information to the X12 File and closes the file
            If m_FileNo = 0 Then Exit Sub

            ' IEA closes only written files. It reports the number of groups and repeats the ISA
            ' control number zero-padded to 9 digits.
            If m_ForRead = False Then
                WriteLine({"IEA",
                            CStr(m_nGroups),
                            Pad(CStr(m_InterchangeControlNumber), 9, True)
                               })
            End If
            FileClose(m_FileNo)
            m_FileNo = 0
        End Sub

        ''' <summary>
        ''' Returns False with an empty array once the pointer is past the end. If no terminator
        ''' remains, the rest of the file becomes the last segment. For example, "N1*ST*Acme~"
        ''' followed by CRLF gives {"N1","ST","Acme"}, and the pointer moves past the line break.
        ''' </summary>
        Public Function GetNextLine(ByRef Line() As String) As Boolean
            '  Returns the next line up to a segment terminator, split into its elements.
            Dim L As String
            Dim i As Integer

            '  Return End of File to Calling Program
            If m_FilePointer > m_FileLen Then
                Line = New String() {}
                Return False
            End If

            i = InStr(m_FilePointer, m_theFile, m_SegmentTerminator)
            If i = 0 Then
                L = Mid(m_theFile, m_FilePointer)
                m_FilePointer = m_FileLen + 1
            Else
                L = Mid(m_theFile, m_FilePointer, i - m_FilePointer)
                m_FilePointer = i + 1
                ' The condition holds only while the character is CR or LF. Mid returns "" past
                ' the end, which stops the loop.
                While Not ((Mid(m_theFile, m_FilePointer, 1) <> ControlChars.Cr) And (Mid(m_theFile, m_FilePointer, 1) <> ControlChars.Lf))
                    m_FilePointer += 1
                End While
            End If
            ' Each element is trimmed, so space padding such as the fixed-width ISA fields is
            ' removed.
            Line = Split(L, m_ElementSeparator)
            For i = 0 To UBound(Line)
                Line(i) = Trim(Line(i))
            Next i
            Return True
        End Function
        ''' <summary>
        ''' Used only for the ISA header. It returns 0 when the element ends at a separator, 1 when
        ''' it ends at the terminator, and -1 when it runs to the end of the file.
        ''' </summary>
        Protected Function GetNextElement(ByRef Value As String) As Short
            '  Returns the next element in Value.  Sets the function value to 1 if end of line.
            '  Set to -1 and sets FilePointer to EOF if End of File encountered
            Dim i As Integer
            Dim sts As Short
            Dim j As Integer

            i = InStr(m_FilePointer, m_theFile, m_ElementSeparator)
            j = InStr(m_FilePointer, m_theFile, m_SegmentTerminator)
            ' The terminator wins when it comes before the next separator, so an element never
            ' runs into the following segment.
            If (j > 0) AndAlso (j < i) Then
                i = j
                sts = 1
            Else
                sts = 0
            End If
            If i = 0 Then
                Value = Mid(m_theFile, m_FilePointer)
                sts = -1
                m_FilePointer = m_FileLen + 1
            Else
                Value = Mid(m_theFile, m_FilePointer, i - m_FilePointer)
                m_FilePointer = i + 1
                If sts = 1 Then
                    '  Advance to Next Line
                    While Not ((Mid(m_theFile, m_FilePointer, 1) <> ControlChars.Cr) And (Mid(m_theFile, m_FilePointer, 1) <> ControlChars.Lf))
                        m_FilePointer += 1
                    End While
                End If
            End If

            GetNextElement = sts
        End Function


        ''' <summary>
        ''' ZeroFill pads on the left with zeros ("42" with 9 gives "000000042"). Otherwise the
        ''' value is padded on the right with spaces. Longer values are never cut to n.
        ''' </summary>
        Protected Function Pad(s As String, n As Short, Optional ZeroFill As Boolean = False) As String
            If ZeroFill Then
                Return s.PadLeft(n, "0"c)
            Else
                Return s.PadRight(n, " "c)
            End If
        End Function

        ''' <summary>
        ''' The loop runs from the end, so trailing Nothing or empty elements are dropped while
        ''' empty ones in the middle are kept. For example, {"N1","ST","",Nothing} first shrinks to
        ''' three elements, then to two, and is written as "N1*ST" followed by the terminator.
        ''' </summary>
        Public Overridable Sub WriteLine(ParamArray Line() As String)
            Dim i As Integer
            Dim bstartFound As Boolean

            '  The Separators are strictly defined values.  If Element Data includes the
            '  separator character, it is removed.
            For i = Line.Length - 1 To 0 Step -1
                If Line(i) Is Nothing Then
                    '  If nothing exists from this point in the array on, then truncate the array at this point.
                    If Not bstartFound Then
                        ReDim Preserve Line(Line.GetUpperBound(0) - 1)
                    End If
                Else
                    Line(i) = Line(i).Replace(m_ElementSeparator, "").Replace(m_SegmentTerminator, "").Replace(m_ComponentSeparator, "")
                    ' The repetition separator is stripped only above version 401, because in
                    ' older versions that ISA position holds the standards ID rather than a
                    ' separator.
                    If Integer.Parse(m_InterchangeControlVersion) > 401 Then Line(i) = Line(i).Replace(m_RepetitionSeparator, "")
                    If Line(i) <> "" Then
                        bstartFound = True
                    Else
                        If Not bstartFound Then
                            ReDim Preserve Line(Line.GetUpperBound(0) - 1)
                        End If
                    End If
                End If
            Next

            WriteLineUnfiltered(Line)
        End Sub

        Private Sub WriteLineUnfiltered(Line() As String)
            Dim theLine As String
            '  Joins the line elements with the element separator and line termination with the segmented terminator
            '  Puts the line out to the data file.  
            '  If AppendNewLine is set, a new line follows each segment.
            theLine = Join(Line, m_ElementSeparator) & m_SegmentTerminator & IIf(m_bAppendNewLine, Environment.NewLine, "")
            FilePut(m_FileNo, theLine)
            m_NumSegs += 1
        End Sub


        Public Sub New(SenderAppCode As String, ReceiverAppCode As String,
                Optional InterchangeControlVersion As String = "")

            ' An empty version defaults to "00401". The GS version and the short interchange date
            ' and time are fixed here, at construction.
            m_InterchangeControlVersion = InterchangeControlVersion.IfEmpty(VERSION_4010)
            m_VersionReleaseIndustryID = m_InterchangeControlVersion + "0"
            m_InterchangeDate = DateTime.Now.ToString("yyMMdd")
            m_InterchangeTime = DateTime.Now.ToString("HHmm")
            m_AckRequired = "0"
            m_UsageIndicator = "P"
            m_ComponentSeparator = ">"
            m_SenderAppCode = SenderAppCode
            m_ReceiverAppCode = ReceiverAppCode
            m_bAppendNewLine = False
        End Sub
#Region "Properties"

        Public Property SenderAppCode As String
            Get
                Return m_SenderAppCode
            End Get
            Set
                m_SenderAppCode = Value
            End Set
        End Property

        Public Property SenderID As String
            Get
                Return m_SenderID
            End Get
            Set
                m_SenderID = Value
            End Set
        End Property

        Public Property SenderIIDQualifier As String
            Get
                Return m_SenderIIDQualifier
            End Get
            Set
                m_SenderIIDQualifier = Value
            End Set
        End Property

        Public Property ReceiverIIDQualifier As String
            Get
                Return m_ReceiverIIDQualifier
            End Get
            Set
                m_ReceiverIIDQualifier = Value
            End Set
        End Property

        Public Property ReceiverID As String
            Get
                Return m_ReceiverID
            End Get
            Set
                m_ReceiverID = Value
            End Set
        End Property

        Public Property ReceiverAppCode As String
            Get
                Return m_ReceiverAppCode
            End Get
            Set
                m_ReceiverAppCode = Value
            End Set
        End Property

        Public Property InterchangeDate As String
            Get
                Return m_InterchangeDate
            End Get
            Set
                m_InterchangeDate = Value
            End Set
        End Property

        Public Property InterchangeTime As String
            Get
                Return m_InterchangeTime
            End Get
            Set
                m_InterchangeTime = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting the control number also seeds the group number, so the first GS uses the ISA
        ''' number. EndGroup then increments it for later groups.
        ''' </summary>
        Public Property InterchangeControlNumber As Integer
            Get
                Return m_InterchangeControlNumber
            End Get
            Set
                m_InterchangeControlNumber = Value
                m_GroupNumber = Value
            End Set
        End Property

        Public Property InterchangeStandardsID As String
            Get
                Return m_InterchangeStandardsID
            End Get
            Set
                m_InterchangeStandardsID = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting this does not change m_VersionReleaseIndustryID, which GS still takes from New
        ''' or OpenForReading.
        ''' </summary>
        Public Property InterchangeControlVersion As String
            Get
                Return m_InterchangeControlVersion
            End Get
            Set
                m_InterchangeControlVersion = Value
            End Set
        End Property

        Public Property UsageIndicator As String
            Get
                Return m_UsageIndicator
            End Get
            Set
                m_UsageIndicator = Value
            End Set
        End Property

        ''' <summary>
        ''' This becomes true at the same point where GetNextLine starts returning False.
        ''' </summary>
        Public ReadOnly Property EOF As Boolean
            Get
                Return m_FilePointer > m_FileLen
            End Get
        End Property

        ''' <summary>
        ''' When this is set, a line break follows each terminator. GetNextLine skips CR/LF, so such
        ''' files read back the same way.
        ''' </summary>
        Public Property AppendNewLine As Boolean
            Get
                Return m_bAppendNewLine
            End Get
            Set
                m_bAppendNewLine = Value
            End Set
        End Property
#End Region
#End Region
#Region "Common Structures"
        Public Sub EndGroup()
            ' m_TransactionNumber started at 1 in StartGroup and is incremented by each
            ' EndTransaction. After two transactions it is 3, so GE01 is "2".
            WriteLine({"GE",
                          CStr(m_TransactionNumber - 1),
                          CStr(m_GroupNumber)})
            m_GroupNumber += 1
        End Sub

        Public Sub StartTransaction(IdentifierCode As String)
            WriteLine({"ST",
                        IdentifierCode,
                        Pad(CStr(m_TransactionNumber), 9, True)})
            ' The ST segment itself counts as 1, because it was already counted by WriteLine
            ' before this reset.
            m_NumSegs = 1
        End Sub

        Public Sub EndTransaction()
            ' The count includes the SE segment itself. For ST plus three body segments, m_NumSegs
            ' is 4 and SE01 is "5".
            WriteLine({"SE",
                        CStr(m_NumSegs + 1),
                        Pad(CStr(m_TransactionNumber), 9, True)})
            m_TransactionNumber += 1
        End Sub

#End Region

#Region "Common Functions"

        ''' <summary>
        ''' Six characters are read as YYMMDD in the 2000s, and eight as CCYYMMDD. Any other length
        ''' returns DBNull.Value, which is why the result is Object. Non-digits become 0 through
        ''' Val, and a zero month or day makes the DateTime constructor throw.
        ''' </summary>
        Public Shared Function ConvertX12Date(d As String) As Object
            If Len(d) = 6 Then
                Return New DateTime(CInt(2000 + Val(d.Substring(0, 2))), CInt(Val(d.Substring(2, 2))), CInt(Val(d.Substring(4, 2))))
            ElseIf Len(d) = 8 Then
                Return New DateTime(CInt(Val(d.Substring(0, 4))), CInt(Val(d.Substring(4, 2))), CInt(Val(d.Substring(6, 2))))
            Else
                Return DBNull.Value
            End If
        End Function

#End Region

    End Class
End Namespace
