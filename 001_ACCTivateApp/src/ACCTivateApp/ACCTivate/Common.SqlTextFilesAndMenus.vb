' Builds SQL filter and ORDER BY text from user search input, and supplies shared helpers for date
' checks, hex and byte conversion, command-line parsing, file copying, popup menus, vendor and
' handheld data queries, and report printing. In Lookup_FilterClauseSql, the search text is turned
' into a date range, a prefix LIKE test or a SearchTerms filter. The caller's sort lists and any
' search-term sort are then merged by MergeSorts. MergeSorts runs MergeSortB over one shared
' dictionary of seen columns, so no column text repeats. The private ICommon_ members forward
' interface calls to the shared implementations, some with conversion or error handling.
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Globalization
Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.CompilerServices
Imports System.Text
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ADODB
Imports System.Xml

Namespace ACCTivateApp.ACCTivate
Partial Public Class Common
    Implements ICommon

    ''' <summary>
    ''' Accepts only text that parses as a date within the SQL Server datetime range. A parseable
    ''' date before 1753 returns False, so callers build no filter. The upper bound is midnight of
    ''' the last day, so a value with a time later that day also returns False.
    ''' </summary>
    Public Shared Function IsSQLDate(Value As String) As Boolean
        If Not IsDate(Value) Then Return False
        Dim d As DateTime = CDate(Value)
        Return (d >= #1/1/1753#) And (d <= #12/31/9999#)
    End Function

    ''' <summary>
    ''' Picks the date-only or date-time extension and by default wraps the result in single quotes
    ''' so it can be placed straight into SQL text. Pass DBQuoted False when the caller adds its own
    ''' quoting.
    ''' </summary>
    Public Shared Function Date_SQLFormat(InDate As DateTime, Optional IncludeTime As Boolean = True, Optional DBQuoted As Boolean = True) As String
        Dim DateString As String = If(IncludeTime, InDate.ToSQLDateTime(), InDate.ToSQLDate())
        If DBQuoted Then Return "'" & DateString & "'" Else Return DateString
    End Function

    Public Shared Function RemoveDoubleQuotes(Value As String) As String
        ' Removes only one enclosing pair, so a value wrapped twice keeps its inner pair. A value
        ' quoted on one side only is returned unchanged.
        If Left(Value, 1) = """" AndAlso Right(Value, 1) = """" Then Return Mid(Value, 2, Len(Value) - 2) Else Return Value
    End Function

    Public Shared Function RemoveBrackets(Value As String) As String
        ' Same rule for square brackets, used to unwrap an identifier such as [Name] to Name.
        If Left(Value, 1) = "[" AndAlso Right(Value, 1) = "]" Then Return Mid(Value, 2, Len(Value) - 2) Else Return Value
    End Function

    Public Shared Function RemoveBracketsOrDoubleQuotes(Value As String) As String
        ' Brackets are tested first. A value starting with neither character is returned as is,
        ' and so is one whose closing character does not match.
        If Value.StartsWith("[") Then Return RemoveBrackets(Value)
        If Value.StartsWith("""") Then Return RemoveDoubleQuotes(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Appends each sort entry to the comma-separated Result unless identical text is already in
    ''' ColumnsFound. The caller shares that dictionary across calls, so later lists cannot repeat
    ''' columns added by earlier ones.
    ''' </summary>
    Private Shared Sub MergeSortB(ByVal ColumnsFound As Dictionary(Of String, Boolean), ByRef Result As String, ByVal Sort As String, ByVal SplitSortString As Boolean)
        ' A lambda cannot capture a ByRef parameter, so the lambda builds on this local copy,
        ' which is written back to Result at the end.
        Dim LocalResult As String = Result
        Sort = Trim(Sort)
        ' A blank list leaves Result untouched.
        If Sort = "" Then Exit Sub
        Dim bt As [Call](Of String) =
                Sub(ByVal s As String)
                    ' Matching is on the exact entry text: only the whole Sort is trimmed, so
                    ' after splitting "A, B" the entry " B" keeps its space and is not equal to
                    ' "B".
                    If Not ColumnsFound.ContainsKey(s) Then
                        ColumnsFound.Add(s, True)
                        If LocalResult <> "" Then LocalResult &= ", "
                        LocalResult &= s
                    End If
                End Sub
        ' Unsplit, the whole trimmed list is one entry and is added or skipped as a unit.
        If Not SplitSortString Then
            bt(Sort)
        Else
            Dim SortEntries() As String = Split(Sort, ",")
            For Each Entry As String In SortEntries
                bt(Entry)
            Next
        End If
        Result = LocalResult
    End Sub

    ''' <summary>
    ''' Both lists are split, so shared columns collapse: "A,B" and "B,C" give "A, B, C".
    ''' </summary>
    Private Shared Function MergeSorts(ByVal Sort1 As String, ByVal Sort2 As String) As String
        Dim ColumnsFound As New Dictionary(Of String, Boolean)
        Dim Result As String = ""
        MergeSortB(ColumnsFound, Result, Sort1, True)
        MergeSortB(ColumnsFound, Result, Sort2, True)
        Return Result
    End Function

    ''' <summary>
    ''' The middle list is kept whole rather than split, so the search-term sort is added as one
    ''' entry unless identical text was already seen.
    ''' </summary>
    Private Shared Function MergeSorts(ByVal Sort1 As String, ByVal Sort2 As String, ByVal Sort3 As String) As String
        Dim ColumnsFound As New Dictionary(Of String, Boolean)
        Dim Result As String = ""
        MergeSortB(ColumnsFound, Result, Sort1, True)
        ' With Pre "Name", this list "X DESC, Name" and Post "Name,ID", the result is "Name, X
        ' DESC, Name, ID", because the whole middle entry is new and only ID is new in Post.
        MergeSortB(ColumnsFound, Result, Sort2, False)
        MergeSortB(ColumnsFound, Result, Sort3, True)
        Return Result
    End Function

    ''' <summary>
    ''' Returns a WHERE fragment matching SelText against Columns and passes back the merged sort
    ''' through SortOrder. An empty SelText or an invalid date gives an empty filter, but SortOrder
    ''' is still set from the pre and post lists.
    ''' </summary>
    Public Shared Function Lookup_FilterClauseSql(Columns As String, SelText As String, IsDate As Boolean, PrependAnd As Boolean, PreSortOrder As String, PostSortOrder As String, ByRef SortOrder As String, BeginsWith As Boolean) As String
        Dim Sql As String = ""
        Dim RawSort As String = ""
        ' The whole Columns value, with one outer bracket pair stripped and then rewrapped, so
        ' "Name" and "[Name]" both give "[Name]". Only the date branch uses it.
        Dim FirstColumn As String = "[" & RemoveBrackets(Columns) & "]"
        'multiple columns - add no brackets
        If Columns <> "" And InStr(Columns, ",") <= 0 And Not String_BeginsWith(Columns, "[", CompareMethod.Text) And Not String_EndsWith(Columns, "]", CompareMethod.Text) Then Columns = FirstColumn
        ' Empty search text leaves both Sql and RawSort empty.
        If SelText = "" Then
        ElseIf IsDate Then
            ' An unparseable or out-of-range date produces no filter rather than an error.
            If IsSQLDate(SelText) Then
                Dim f As DateTime = CDate(SelText)
                ' With no column, the filter targets the DateYear, DateMonth and DateDay columns,
                ' filled with the parsed date's year, month and day numbers.
                If Columns = "" Then
                    Sql = "DateYear = " & Year(f) & " AND DateMonth = " & Month(f) & " AND DateDay = " & DateAndTime.Day(f)
                Else
                    ' A half-open range from midnight of the day to midnight of the next day
                    ' matches any time within that day without needing an end-of-day literal.
                    Sql = FirstColumn & " >= " & Date_SQLFormat(f, False) & " AND " & FirstColumn & " <" & Date_SQLFormat(DateAdd("d", 1, f), False)
                End If
            End If
        ElseIf BeginsWith Then
            ' Each comma-separated column gets its own LIKE prefix test, with the text escaped for
            ' the ^ escape character. The tests are joined with OR, so a match on any column
            ' passes.
            Dim ColArray As String() = Split(Columns, ",")
            For Each Col As String In ColArray
                Dim Term As String = Col & " LIKE '" & PrepLIKEStringEscape(SelText) & "%' ESCAPE '^'"
                Sql &= If(Sql <> "", " OR ", "") & Term
            Next
        Else
            ' SearchTerms produces both the filter and a sort for the columns. This is the only
            ' branch that sets RawSort.
            Dim st As New SearchTerms(SelText)
            Sql = st.ToSql(Columns)
            RawSort = st.ToSort(Columns)
        End If

        ' The sort order is recomputed on every call, even when no filter was built.
        SortOrder = MergeSorts(PreSortOrder, RawSort, PostSortOrder)
        ' With PrependAnd, a non-empty filter becomes " AND (...)" so it can follow an existing
        ' condition and its ORs stay grouped. An empty filter stays empty, leaving no dangling
        ' AND.
        Return (If(PrependAnd And Sql <> "", " AND (", "")) & Sql & (If(PrependAnd And Sql <> "", ")", ""))
    End Function
    ''' <summary>
    ''' Interface entry point. It forwards all arguments and returns SortOrder through the ByRef
    ''' parameter.
    ''' </summary>
    Private Function ICommon_Lookup_FilterClauseSql(Columns As String, SelText As String, IsDate As Boolean, PrependAnd As Boolean, PreSortOrder As String, PostSortOrder As String, ByRef SortOrder As String, BeginsWith As Boolean) As String Implements ICommon.Lookup_FilterClauseSql
        Return Lookup_FilterClauseSql(Columns, SelText, IsDate, PrependAnd, PreSortOrder, PostSortOrder, SortOrder, BeginsWith)
    End Function

    ''' <summary>
    ''' Scales the rounded magnitude by the largest unit constant it reaches and suffixes T, B, M or
    ''' K. It shows one decimal below 100 units and none at 100 or more, and shows negatives in
    ''' parentheses. With THOUSAND as 1000, -1,234 with IsCurrency gives "($1.2K)" and 250,000 gives
    ''' "250K".
    ''' </summary>
    Public Shared Function FormatApproximateAmount(Amount As Decimal, IsCurrency As Boolean) As String
        ' Math.Round uses banker's rounding by default, so 2.5 becomes 2 and 3.5 becomes 4. Below
        ' one thousand the number therefore never shows a decimal.
        Amount = Math.Round(Amount)
        Dim Neg As Boolean
        ' The sign is removed so the thresholds compare magnitudes, and it is restored as
        ' parentheses at the end.
        If Amount < 0 Then Neg = True : Amount = -Amount
        Dim Num, u As String
        If Amount >= TRILLION Then
            ' The 100-unit test uses the undivided amount, so it decides precision per unit.
            With Amount / TRILLION : Num = .ToString(If(Amount >= 100 * TRILLION, "0", "0.#")) : u = "T" : End With
        ElseIf Amount >= BILLION Then
            With Amount / BILLION : Num = .ToString(If(Amount >= 100 * BILLION, "0", "0.#")) : u = "B" : End With
        ElseIf Amount >= MILLION Then
            With Amount / MILLION : Num = .ToString(If(Amount >= 100 * MILLION, "0", "0.#")) : u = "M" : End With
        ElseIf Amount >= THOUSAND Then
            With Amount / THOUSAND : Num = .ToString(If(Amount >= 100 * THOUSAND, "0", "0.#")) : u = "K" : End With
        Else
            Num = Amount.ToString(If(Amount >= 100, "0", "0.#")) : u = ""
        End If
        Return (If(Neg, "(", "")) & (If(IsCurrency, "$", "")) & Num & u & (If(Neg, ")", ""))
    End Function
    ''' <summary>
    ''' CDec throws when the object cannot be converted to Decimal.
    ''' </summary>
    Private Function ICommon_FormatApproximateAmount(Amount As Object, IsCurrency As Boolean) As String Implements ICommon.FormatApproximateAmount
        Return FormatApproximateAmount(CDec(Amount), IsCurrency)
    End Function

    ''' <summary>
    ''' Any parse or formatting error returns the input text unchanged instead of raising.
    ''' </summary>
    Private Function ICommon_PrettyPrintXML(ByVal Xml As String) As String Implements ICommon.PrettyPrintXML
        Try
            Dim p As New XPathParser(Xml)
            Return p.PrettyPrint()
        Catch ex As Exception
            'for now, return unmodified string
            Return Xml
        End Try
    End Function

    ''' <summary>
    ''' Fills Locations with one row per matched node: line, position, tag line and tag position.
    ''' Any exception, including a bad XPath or bad XML, is reported through Message with a False
    ''' result.
    ''' </summary>
    Private Function ICommon_XPathSearch(ByRef Namespaces As String(,), ByVal Xml As String, ByVal XPath As String, ByRef Locations As Integer(,), ByRef Message As String) As Boolean Implements ICommon.XPathSearch
        Message = ""
        Try
            Dim ll As New List(Of Integer)
            Dim lp As New List(Of Integer)
            Dim tl As New List(Of Integer)
            Dim tp As New List(Of Integer)
            Dim p As New XPathParser(Xml)
            ' Each row supplies a prefix in column 0 and its namespace URI in column 1.
            For i As Integer = 0 To UBound(Namespaces, 1)
                p.Namespaces.AddNamespace(Namespaces(i, 0), Namespaces(i, 1))
            Next
            Dim nav As System.Xml.XPath.XPathNodeIterator = p.Select(XPath)
            While nav.MoveNext
                ' Line and position come from the node the iterator currently points at.
                Dim li As IXmlLineInfo = CType(nav.Current, IXmlLineInfo)
                ll.Add(li.LineNumber) : lp.Add(li.LinePosition)
                'for this call, tagstart and Tagend locations are the same
                tl.Add(li.LineNumber) : tp.Add(0)
            End While
            ' With no matches this allocates zero rows of four columns, and the call still returns
            ' True.
            ReDim Locations(ll.Count - 1, 3)
            For i As Integer = 0 To ll.Count - 1
                Locations(i, 0) = ll(i) : Locations(i, 1) = lp(i) : Locations(i, 2) = tl(i) : Locations(i, 3) = tp(i)
            Next
            Return True
        Catch ex As Exception
            Message = ex.Message : Return False
        End Try
    End Function

    ''' <summary>
    ''' DirectCast requires the concrete User type, so any other IUser implementation throws
    ''' InvalidCastException. The opened session is disposed as soon as the call returns.
    ''' </summary>
    <CLSCompliant(False)>
    Public Function SalesOrder_CreateAssembly(User As IUser, OrderPK As String, PKIsGUID As Boolean, ByRef Message As String) As Integer
        Using s As Session = DirectCast(User, User).OpenSession()
            Return SalesOrder.CreateAssembly(s, OrderPK, PKIsGUID, Message)
        End Using
    End Function

    ''' <summary>
    ''' Returns one result per order key from CreateAssemblies, using a session that lives only for
    ''' this call.
    ''' </summary>
    <CLSCompliant(False)>
    Public Function SalesOrder_CreateAssemblies(User As IUser, ByRef OrderPKs() As String, PKIsGUID As Boolean, ByRef Message As String) As Integer()
        Using s As Session = DirectCast(User, User).OpenSession()
            Return SalesOrder.CreateAssemblies(s, OrderPKs, PKIsGUID, Message)
        End Using
    End Function

    ''' <summary>
    ''' Passes the whole key array to the CreateAssembly overload, which returns a single integer
    ''' rather than one per order.
    ''' </summary>
    <CLSCompliant(False)>
    Public Function SalesOrder_CreateConsolidatedAssembly(User As IUser, ByRef OrderPKs() As String, PKIsGUID As Boolean, ByRef Message As String) As Integer
        Using s As Session = DirectCast(User, User).OpenSession()
            Return SalesOrder.CreateAssembly(s, OrderPKs, PKIsGUID, Message)
        End Using
    End Function

    'Necessary, because COM does not support generic methods (of any type).
    Public Function SalesOrder_CleanRegNumbers(ByRef Values() As Integer) As Integer()
        ' Filters out negative numbers through the RemoveIf extension.
        Return Values.RemoveIf(Function(X As Integer) X < 0)
    End Function

    Public Function SalesOrder_SummarizeRegNumbers(ByRef Values() As Integer) As String
        ' Negatives are removed first, so the range summary covers only the kept numbers.
        Return SalesOrder_CleanRegNumbers(Values).SummarizeRanges()
    End Function

    'get sort order to sort strings util indexing (array of sorted original indices)
    Public Function NaturalStringSort(ByRef Values() As String) As Integer()
        ' Returns Nothing for an empty array. Otherwise res starts as the indices 0 to n-1 and is
        ' sorted by comparing the strings those indices point at, so Values itself is never
        ' reordered. Array.Sort is not stable, so indices of equal strings may come out in either
        ' order.
        Dim res() As Integer = Nothing
        If UBound(Values) >= 0 Then
            ReDim res(UBound(Values))
            For i As Integer = 0 To UBound(res) : res(i) = i : Next
            ' Local copy, because a lambda cannot capture the ByRef parameter.
            Dim SortValues() As String = Values
            Array.Sort(res, Function(ByVal X As Integer, ByVal Y As Integer) NaturalStringComparison(SortValues(X), SortValues(Y)))
        End If
        Return res
    End Function

    Public Shared Function HexToByte(Value As String) As Byte
        ' Parses hex text such as "0a" or "FF" into 0 to 255. Convert.ToByte throws an
        ' OverflowException above FF, for example for "1FF".
        Return Convert.ToByte(Integer.Parse(Value, NumberStyles.HexNumber))
    End Function

    Public Shared Function HexToByteArray(Value As String) As Byte()
        ' Sizes the array to half the text length and fills byte (i-1)\2 from the two characters
        ' starting at 1-based position i, so "0AFF" gives 10 and 255.
        Dim Result(Len(Value) \ 2 - 1) As Byte
        For i As Integer = 1 To Len(Value) Step 2
            Result((i - 1) \ 2) = HexToByte(Mid(Value, i, 2))
        Next
        Return Result
    End Function

    Public Shared Function ByteToHex(Value As Byte) As String
        ' Hex adds no leading zero, so a single digit is padded to keep two characters per byte.
        ' For example, 10 gives "0A", which keeps the output readable by HexToByteArray.
        Dim Result As String = Hex(Value)
        Return (If(Len(Result) = 1, "0", "")) & Result
    End Function

    Public Shared Function ByteArrayToHex(Value() As Byte) As String
        Dim Result As New StringBuilder
        Dim i As Integer
        ' An empty array has UBound -1, so the loop is skipped and an empty string is returned.
        For i = 0 To UBound(Value)
            Result.Append(ByteToHex(Value(i)))
        Next i
        Return Result.ToString
    End Function

    Public Shared Function Ellipsis(Text As String, MaxLength As Integer) As String
        ' The three dots count toward MaxLength, so "abcdefgh" with 6 gives "abc...".
        Return If(Len(Text) <= MaxLength, Text, Left(Text, MaxLength - 3) & "...")
    End Function

    ''' <summary>
    ''' Writes one debug line for a key press. The line holds the modifier combination, the key code
    ''' and value, and the sender's parent, parent form and container with their window handles.
    ''' </summary>
    Public Shared Sub PrintKeyEvent(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Dim sKeyCode As String = "{0}".FormatWith(e.KeyCode)
        ' Key names longer than two characters show as "--" in the combination, so "Ctrl+Shift+A"
        ' appears in full while named keys show "Ctrl+--". The key code itself still appears later
        ' in the message.
        Dim sWhichKey As String = (If(e.Control, "Ctrl+", "")) & (If(e.Alt, "Alt+", "")) & (If(e.Shift, "Shift+", "")) & "{0}".FormatWith(If(sKeyCode.Length > 2, "--", sKeyCode))
        'Show the control and the parent form or user control if there is one
        Dim strParentname As String = ""
        Dim ctl As Control = TryCast(sender, Control)
        If ctl IsNot Nothing Then
            strParentname = "[IdentifyParent"
            ' Reading Handle creates the window handle if it does not exist yet.
            If ctl.Parent IsNot Nothing Then : strParentname &= ":Parent=" & ctl.Parent.Name & ", " & ctl.Parent.Handle.ToString() : End If
            Dim uctrl As UserControl = TryCast(sender, UserControl)
            If uctrl IsNot Nothing AndAlso uctrl.ParentForm IsNot Nothing Then
                strParentname &= ":ParentForm=" & uctrl.ParentForm.Name & ", " & uctrl.ParentForm.Handle.ToString()
            End If
            If ctl.Container IsNot Nothing Then
                ' When the container is not a Control, a placeholder is written instead of a name.
                Dim control2 As Control = TryCast(ctl.Container, Control)
                If control2 IsNot Nothing Then
                    strParentname &= ":Container=" & control2.Name & ", " & control2.Handle.ToString()
                Else
                    strParentname &= ":Container=<???>"
                End If
            End If
            strParentname &= "]."
        End If

        Dim s As String = "{0}[{1}].[ProcessKeyEvent].[{2}].[{3}].[{4}]".FormatWith(strParentname, ctl.Name, e.KeyCode, e.KeyValue, sWhichKey)
        DebugPrint(s)
    End Sub

    Public Shared Function GetComputerName() As String
        Return Environment.MachineName
    End Function

    ''' <summary>
    ''' Reports Environment.OSVersion, whose value on newer Windows can depend on the application
    ''' manifest.
    ''' </summary>
    Public Shared Sub GetWindowsVersion(ByRef VersionMajor As Integer, ByRef VersionMinor As Integer)
        Dim os As OperatingSystem = Environment.OSVersion
        VersionMajor = os.Version.Major
        VersionMinor = os.Version.Minor
    End Sub

    Public Shared Function GetCommandArg(ByVal Arg As String) As String
        Return GetCommandArg(Arg, Environment.CommandLine)
    End Function

    ''' <summary>
    ''' Splits the command line on spaces, keeping double-quoted runs in one token. It returns the
    ''' token right after the first token equal to Arg, minus one enclosing quote pair, or "" when
    ''' Arg is absent or last. For app.exe /f "C:\My Files\a.txt" with Arg "/f", the result is C:\My
    ''' Files\a.txt.
    ''' </summary>
    Public Shared Function GetCommandArg(Arg As String, CommandLine As String) As String
        Dim ArgStart As Integer
        Dim Param As String
        Dim ParamStarted As Boolean
        Dim m As Integer = 1
        Dim s As String

        Do Until m > Len(CommandLine)
            ' Skips the spaces before the next token.
            Do Until m > Len(CommandLine)
                s = Mid(CommandLine, m, 1)
                If s <> " " Then Exit Do
                m += 1
            Loop
            ArgStart = m
            Dim QuoteOpen As Boolean
            ' Each quote toggles the quoted state, so spaces inside quotes do not end the token.
            ' The quotes themselves stay in the token until the return step.
            Do Until m > Len(CommandLine)
                s = Mid(CommandLine, m, 1)
                If s = """" Then
                    QuoteOpen = Not QuoteOpen
                ElseIf s = " " And Not QuoteOpen Then
                    Exit Do
                End If
                m += 1
            Loop
            Param = Mid(CommandLine, ArgStart, m - ArgStart)
            If ParamStarted Then
                ' Quotes are removed only when the token is longer than one character and has a
                ' quote at both ends.
                If Len(Param) > 1 And Left(Param, 1) = """" And Right(Param, 1) = """" Then Param = Mid(Param, 2, Len(Param) - 2)
                Return Param
            End If
            If Param = Arg Then ParamStarted = True
            ' Steps past the space that ended the token before scanning the next one.
            ArgStart = m + 1 : m += 1
        Loop
        Return ""
    End Function

    ''' <summary>
    ''' GetTempFileName creates an empty file, which is then renamed, so the returned path already
    ''' exists. An empty Ext keeps .tmp, and a missing dot is added, so "pdf" becomes ".pdf".
    ''' </summary>
    Public Shared Function GetTempFileNameWithThisExtension(Ext As String) As String
        If Ext.IsEmpty() Then
            Ext = ".tmp"
        ElseIf Not Ext.StartsWith(".") Then
            Ext = ".".ConcatThis(Ext)
        End If
        Dim OldName As String = System.IO.Path.GetTempFileName
        Dim NewName As String = OldName.ReplaceThis(".tmp", Ext)
        ' File.Move throws an IOException if a file with the new name already exists.
        File.Move(OldName, NewName)
        Return NewName
    End Function

    Public Shared Function ReadAllBytesFromFile(Filename As String) As Byte()
        Return File.ReadAllBytes(Filename)
    End Function

    Public Shared Function FileExists(fn As String) As Boolean
        Return File.Exists(fn)
    End Function

    Public Shared Function DirExists(fn As String) As Boolean
        Return Directory.Exists(fn)
    End Function

    ''' <summary>
    ''' Copies a single file when Source is a file. When Source is a folder and Recursive is set, it
    ''' mirrors the folder into Destination, creating folders as needed. A folder Source with
    ''' Recursive False copies nothing. Without Overwrite, existing destination files are kept and
    ''' no error is raised.
    ''' </summary>
    Public Shared Sub CopyFiles(Source As String, Destination As String, Recursive As Boolean, Overwrite As Boolean)
        If File.Exists(Source) Then
            If Overwrite OrElse (Not File.Exists(Destination)) Then File.Copy(Source, Destination, Overwrite)
        ElseIf Recursive AndAlso Directory.Exists(Source) Then
            If Not Directory.Exists(Destination) Then Directory.CreateDirectory(Destination)

            Dim Dir As New DirectoryInfo(Source)
            For Each SubDir As DirectoryInfo In Dir.GetDirectories
                'copy all non-hidden subfolders
                If Left(SubDir.Name, 1) <> "." Then CopyFiles(SubDir.FullName, Destination & "\" & SubDir.Name, Recursive, Overwrite)
            Next

            For Each FileEntry As FileInfo In Dir.GetFiles
                ' Files are copied after subfolders. Only folders with a leading dot are skipped,
                ' not files.
                If Overwrite OrElse Not File.Exists(Destination & "\" & FileEntry.Name) Then FileEntry.CopyTo(Destination & "\" & FileEntry.Name, Overwrite)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a context menu from "Caption=Tag" strings that all share MenuHandler. The text after
    ''' = becomes the item's Tag, or the caption when that part is empty, so the handler can read
    ''' the clicked item's Tag either way.
    ''' </summary>
    Public Shared Sub PopupMenu(sender As Object, MenuItems() As String, Control As Control, XPos As Integer, YPos As Integer, MenuHandler As EventHandler)
        Dim m As New ContextMenuStrip
        For Each MenuItem As String In MenuItems
            Dim Split = MenuItem.SplitAt("=", False, False, True)
            Dim Item As New ToolStripMenuItem(Split.LeftHalf, Nothing, MenuHandler)
            Item.Tag = Split.RightHalf.IfEmpty(Split.LeftHalf)
            Split = Nothing
            m.Items.Add(Item)
        Next
        DisposeMenuWhenClosed(m)
        m.Show(Control, XPos, YPos)
        m = Nothing
    End Sub

    Private Shared Sub DisposeMenuWhenClosed(cms As ContextMenuStrip)
        ' Dispose is posted with BeginInvoke instead of called directly, so the strip is not
        ' disposed while it is still raising its own Closed event.
        AddHandler cms.Closed, Sub(ms As Object, ce As ToolStripDropDownClosedEventArgs) cms.BeginInvoke(New MethodInvoker(AddressOf cms.Dispose))
    End Sub

    ''' <summary>
    ''' Keys become captions and values become tags. Hashtable enumeration order is undefined, so
    ''' item order need not match insertion.
    ''' </summary>
    Public Shared Sub PopupMenu(sender As Object, MenuItems As Hashtable, Control As Control, XPos As Integer, YPos As Integer, MenuHandler As EventHandler)
        Dim m As New ContextMenuStrip
        For Each Item As DictionaryEntry In MenuItems
            Dim Mi As New ToolStripMenuItem(Item.Key.ToString(), Nothing, MenuHandler)
            Mi.Tag = Item.Value
            m.Items.Add(Mi)
        Next
        DisposeMenuWhenClosed(m)
        m.Show(Control, XPos, YPos)
        m = Nothing
    End Sub

    Public Shared Function RunningInIDE() As Boolean
        Return Debugger.IsAttached
    End Function

    Public Shared Function UBound2(Array As Object) As Integer
        ' Works for any IList, arrays included. Nothing gives -1, matching UBound of an empty
        ' array, and a non-IList argument throws InvalidCastException.
        Return If(Array Is Nothing, -1, DirectCast(Array, IList).Count - 1)
    End Function

    ''' <summary>
    ''' Selects the vendor row by GUIDVendor or by VendorID, quoting the value with DBQuote. Returns
    ''' an open static, server-side recordset with optimistic locking.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Function GetVendorRecord(Session As Session, ID As String, ByGUID As Boolean) As Recordset
        Dim Sql As String = "SELECT * from {{Ap_Vend2}} WHERE "
        If ByGUID Then Sql = Sql & "GUIDVendor=" & DBQuote(ID, False) Else Sql = Sql & "VendorID=" & DBQuote(ID, True)
        'get vendor.
        Return Session.Connections.ReturnCYMARS(Sql, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseServer, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdText, False)
    End Function

    Public Shared Function FindVendorByGUID(Session As Session, GUIDVendor As Object) As SqlClient.SqlDataReader
        ' Uses a parameterized query on the session's ADO.NET connection and current transaction.
        ' The GUID is converted by StringToDBGUID before being bound as a uniqueidentifier.
        Dim command As New SqlClient.SqlCommand("Select * From tbVendor Where GUIDVendor = @GUIDVendor", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
        command.Parameters.Add("@GUIDVendor", SqlDbType.UniqueIdentifier)
        command.Parameters("@GUIDVendor").Value = StringToDBGUID(GUIDVendor)
        Dim datareader As SqlClient.SqlDataReader = command.ExecuteReader
        ' The reader is already on the first row when returned, so callers read fields without
        ' calling Read and must close it themselves. With no row, the reader is closed and a
        ' warning exception is thrown.
        If Not datareader.Read Then datareader.Close() : Throw New ACCTivateWarningException("Could not find vendor by GUID, GUIDVendor: " & GUIDVendor.ToString)
        Return datareader
    End Function

    Public Shared Function FindVendorByID(Session As Session, VendorID As String) As SqlClient.SqlDataReader
        Dim command As New SqlClient.SqlCommand("Select * From tbVendor Where VendorID = @VendorID", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
        command.Parameters.Add("@VendorID", SqlDbType.VarChar)
        command.Parameters("@VendorID").Value = VendorID
        Dim datareader As SqlClient.SqlDataReader = command.ExecuteReader
        ' Same contract as the GUID lookup: positioned on the first row on success, closed before
        ' the warning is thrown.
        If Not datareader.Read Then datareader.Close() : Throw New ACCTivateWarningException("Could not find vendor '" & VendorID & "'")
        Return datareader
    End Function

    Public Shared Function GetHandheldCompanyData(Session As Session) As DataSet
        ' Sends a single batch of SELECT statements. Each result set is named by its position in
        ' the list passed to ReturnDataSet.
        Dim Sql As String = ""
        Sql &= "SELECT * FROM tbCurrency ORDER BY CurrencyCode"
        Sql &= " SELECT GUIDWarehouse, WarehouseID, Description, Layout, Active FROM tbWarehouse ORDER BY WarehouseID"
        Sql &= " SELECT * FROM tbWHLocation ORDER BY Sequence"
        Sql &= " SELECT GUIDBranch, BranchID, Name, Active FROM tbBranch ORDER BY BranchID"
        Sql &= " SELECT ID AS UserID, Name AS UserName FROM tbAccess ORDER BY ID"
        Sql &= " SELECT * FROM [tbSystemOption]"
        Sql &= " SELECT * FROM tbOrderWorkFlowStatus ORDER BY Abbreviation"
        Sql &= " SELECT * from tbRoute"

        '[PermissionGroups]
        Sql &= " SELECT m.PermissionGroup, m.Permission, COALESCE(p.[Option], m.[Default]) AS [Option] " _
            & "FROM tbAccessPermissionMaster AS m LEFT OUTER JOIN tbAccessPermission AS p " _
            & "ON p.GUIDAccess IN (SELECT GUIDAccess FROM tbAccess WHERE ID = '" & PrepLIKEString(Session.User.LogonID) & "') AND m.PermissionGroup = p.PermissionGroup AND m.Permission = p.Permission"
        '[Access]
        Sql &= " SELECT * FROM tbAccess WHERE ID = '" & PrepLIKEString(Session.User.LogonID) & "'"
        '[ProductUnit]
        Sql &= " SELECT * FROM tbProductUnit WHERE Active <> 0"
        '[ReportDefinition]
        Sql &= " SELECT Module, SubModule, PermissionGroup, Permission, DocumentType, ReportID, Description FROM tbReportDefinition"
        '[Configuration]
        Sql &= " SELECT CASE WHEN EXISTS(SELECT * FROM tbVendorInfo WHERE COALESCE(BarcodeTypeID, '') <> '') THEN 1 ELSE 0 END AS RepairBarcodes"

        ' The thirteen queries map in order to the thirteen names, so adding or moving a query
        ' requires the same change here. AccessPermission takes each user override and falls back
        ' to the master default through COALESCE. Configuration holds 1 when any vendor info row
        ' has a non-empty BarcodeTypeID.
        Return Session.Connections.ReturnDataSet(Sql, New String() {"Currency", "WarehouseList", "WHLocation", "Branch", "UserList", "Options", "OrderWorkFlowStatus", "Route",
                                                         "AccessPermission", "Access", "ProductUnit", "ReportDefinition", "Configuration"})
    End Function


    ''' <summary>
    ''' Search the database for the given ReportID and Print it
    ''' </summary>
    ''' <param name="Parameters">Layed out in the order that the parameters are exported from the Crystal Report.  Any element that contains "nothing" will not be set as a criteria when ran.</param>
    Public Shared Sub PrintReport(Session As Session, ReportID As String, Parameters() As Object, Copies As Integer)
        ' Loads the settings by report ID, optionally overrides the copy count, applies the
        ' positional Parameters as equality criteria, then prints. Each failure is logged in
        ' detail and rethrown as a short message that points to the log.
        Dim ErrMsg As String = ""
        Dim Settings As ReportSettings = ReportSettings.LoadByReportID(Session, ReportID, ErrMsg)
        If Settings Is Nothing Then
            ErrorLog.MsgLog(Session.User, "Problem loading report definition for '" & ReportID & "': " & ErrMsg)
            Throw New ACCTivateException("Problem loading report definition for '" & ReportID & "'. View Acctivate log for details.")
        End If
        ' Zero keeps the copy count stored in the settings. The three-argument overload passes
        ' zero.
        If Copies <> 0 Then Settings.Copies = Copies
        Using Rpt As Report = Report.LoadByReportSettings(Settings, New RptCriteria(), ErrMsg)
            If Rpt Is Nothing Then
                ErrorLog.MsgLog(Session.User, "Problem loading report '" & ReportID & "': " & ErrMsg)
                Throw New ACCTivateException("Problem loading report '" & ReportID & "'. View Acctivate log for details.")
            Else
                'Fill out parameters so that the methodology below can fill in the Criteria
                Dim i As Integer
                If Parameters IsNot Nothing Then : i = 0
                    ' Parameters pair with the ReportParameters rows by position. A Nothing
                    ' element or a row past the array's end adds no criterion, so {Nothing, "X"}
                    ' filters only on the second parameter.
                    For Each Row As DataRow In Settings.ReportParameters.Rows
                        If i <= UBound(Parameters) AndAlso Parameters(i) IsNot Nothing Then
                            Rpt.Criteria.Add(New RptCriterion With {.Field = CStr2(Row(ReportParameter.ReportParameterColumns.Name)), .Relation = "="c, .Value1 = Parameters(i)})
                        End If
                        i += 1
                    Next
                End If

                ' Only report engine and Win32 errors are translated here, and other exceptions
                ' propagate unchanged.
                Try
                    Rpt.PrintReport()
                Catch ex As CrystalDecisions.CrystalReports.Engine.EngineException
                    ErrorLog.MsgLog(Session.User, "Problem printing report '" & ReportID & "': " & ex.Message)
                    Throw New ACCTivateException("Problem printing report '" & ReportID & "'. View Acctivate log for details.")
                Catch ex As Win32Exception
                    ErrorLog.MsgLog(Session.User, "Problem printing report '" & ReportID & "'. This may be caused by trying to print to a network printer.  Full exception: " & ex.Message)
                    Throw New ACCTivateException("Problem printing report '" & ReportID & "'. This may be caused by trying to print to a network printer.  View Acctivate log for details.")
                End Try
            End If
        End Using
    End Sub
    Public Shared Sub PrintReport(Session As Session, ReportID As String, Parameters() As Object)
        PrintReport(Session, ReportID, Parameters, 0)
    End Sub

End Class
End Namespace
