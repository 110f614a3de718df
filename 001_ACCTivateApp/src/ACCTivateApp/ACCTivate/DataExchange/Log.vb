' Collects data-exchange log entries in a DataTable, where each row holds a message, a severity, a
' time and a snapshot of the current context, and exposes live filtered views of warnings, errors
' and crashes. Callers set the location they are working on by opening nested sections on Context;
' a section changes the context's fields and restores them on Close or Dispose. Every logged note
' copies those fields into its row, after passing the document, subdocument, table and column
' names through Translations. LogNote, LogException and LogCrash all go through WriteToLog, which
' may split exception messages into several rows, can forward the entry to a shared log, and then
' signals the attached SignalControl. Access to the table is synchronized on the table itself, and
' WriteLog appends the whole table to a file as a fixed-width text report.
Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class Log
    Implements ACCTivateApp.ACCTivateAppInterfaces.IDataExchangeLog

    ''' <summary>
    ''' Backing table for all entries, and also the object that every SyncLock in this class locks
    ''' on.
    ''' </summary>
    Private Log As DataTable
    ''' <summary>
    ''' Holds all current rows sorted by Note, so that AddLogRow can use Find to reject a note that
    ''' is already present.
    ''' </summary>
    Public LogByNote As DataView
    ''' <summary>
    ''' Live view of ErrorNote and CrashNote rows, because Type &gt; 1 matches both 2 and 3;
    ''' MoveToErrorsList reads it.
    ''' </summary>
    Public Errors As DataView
    ''' <summary>
    ''' Live view of WarningNote rows only.
    ''' </summary>
    Public Warnings As DataView
    ''' <summary>
    ''' Live view of CrashNote rows only. These rows come from LogCrash and from exceptions that
    ''' LogException does not recognize.
    ''' </summary>
    Public Exceptions As DataView

    ''' <summary>
    ''' Current location fields. AddLogRow copies them into each new row, so they must be set before
    ''' the note is logged.
    ''' </summary>
    Public Context As LogContext
    ''' <summary>
    ''' Display-name lookups applied to the context's document, subdocument, table and column names
    ''' when rows are written, and again by MoveToErrorsList.
    ''' </summary>
    Public Translations As ColumnTranslations

    Public Sub New()
        Me.New(NewLog())
    End Sub

    ''' <summary>
    ''' Wraps the given table instead of a new one. The views are built over it, so any rows already
    ''' in the table appear in them at once.
    ''' </summary>
    Public Sub New(ByVal LogTable As DataTable)
        Log = LogTable

        LogByNote = New DataView(Log, _
            "", _
            "Note", _
            DataViewRowState.CurrentRows)

        Errors = New DataView(Log, _
            "Type > 1", _
            "", _
            DataViewRowState.CurrentRows)

        Warnings = New DataView(Log, _
            "Type = 1", _
            "", _
            DataViewRowState.CurrentRows)

        Exceptions = New DataView(Log, _
            "Type = 3", _
            "", _
            DataViewRowState.CurrentRows)

        Translations = New ColumnTranslations()
        Context = New LogContext()
    End Sub

    Protected m_SignalControl As SignalControl

    Public Property SignalControl As SignalControl
        Get
            Return m_SignalControl
        End Get
        Set(ByVal value As SignalControl)
            m_SignalControl = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the same field through the interface. The setter's DirectCast throws
    ''' InvalidCastException for an ISignalControl that is not a SignalControl, while Nothing passes
    ''' through.
    ''' </summary>
    Private Property IDataExchangeLog_SignalControl As ACCTivateAppInterfaces.ISignalControl Implements ACCTivateAppInterfaces.IDataExchangeLog.SignalControl
        Get
            Return Me.SignalControl
        End Get
        Set(ByVal value As ACCTivateAppInterfaces.ISignalControl)
            Me.SignalControl = DirectCast(value, SignalControl)
        End Set
    End Property

    ''' <summary>
    ''' When True, WriteToLog also sends each entry to ErrorLog.MsgLog together with LogHeader and
    ''' Subdirectory.
    ''' </summary>
    Public Property WriteToSharedLog() As Boolean
        Get
            Return m_WriteToSharedLog
        End Get
        Set(ByVal value As Boolean)
            m_WriteToSharedLog = value
        End Set
    End Property
    Public Property Subdirectory() As String
        Get
            Return m_Subdirectory
        End Get
        Set(ByVal value As String)
            m_Subdirectory = value
        End Set
    End Property
    Public Property LogHeader() As ILogHeader
        Get
            Return m_LogHeader
        End Get
        Set(ByVal value As ILogHeader)
            m_LogHeader = value
        End Set
    End Property
    Private m_WriteToSharedLog As Boolean
    Private m_Subdirectory As String
    Private m_LogHeader As ILogHeader

    ''' <summary>
    ''' Numeric severities stored in the Type column. The view filters compare against these
    ''' numbers, so changing a value changes which view a row appears in.
    ''' </summary>
    Public Enum EntryType As Integer
        InformationNote = 0
        WarningNote = 1
        ErrorNote = 2
        CrashNote = 3
    End Enum

    ''' <summary>
    ''' Default schema. Time is a String column, so the Now value is stored as text and WriteLog
    ''' parses it back with CDate. Exception holds the exception object itself, which WriteLog needs
    ''' for the crash stack trace.
    ''' </summary>
    Protected Shared Function NewLog() As DataTable
        Dim NewTable As New DataTable("Log")

        NewTable.Columns.Add("Time", GetType(String))
        NewTable.Columns.Add("TemplateID", GetType(String))
        NewTable.Columns.Add("DocumentID", GetType(String))
        NewTable.Columns.Add("SubdocumentID", GetType(String))
        NewTable.Columns.Add("Source", GetType(String))
        NewTable.Columns.Add("Line", GetType(String))
        NewTable.Columns.Add("LineColumn", GetType(String))
        NewTable.Columns.Add("Note", GetType(String))
        NewTable.Columns.Add("Message", GetType(String))
        NewTable.Columns.Add("Type", GetType(Integer))
        NewTable.Columns.Add("ID", GetType(String))
        NewTable.Columns.Add("Table", GetType(String))
        NewTable.Columns.Add("Column", GetType(String))
        NewTable.Columns.Add("OriginalValue", GetType(String))
        NewTable.Columns.Add("ConvertedValue", GetType(String))
        NewTable.Columns.Add("Exception", GetType(Exception))
        NewTable.Columns.Add("DocType", GetType(String))
        NewTable.Columns.Add("DocNumber", GetType(String))
        NewTable.Columns.Add("PopUp", GetType(Boolean))

        Return NewTable
    End Function

    ''' <summary>
    ''' Locks the table so that a clear cannot interleave with AddLogRow, Trim or WriteLog.
    ''' </summary>
    Public Sub Clear()
        SyncLock Log
            Log.Rows.Clear()
        End SyncLock
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            SyncLock Log
                Return Log.Rows.Count
            End SyncLock
        End Get
    End Property
    ''' <summary>
    ''' Fetches the row through the default property, which holds the lock only while fetching. The
    ''' cells are then read without the lock and converted to the ByRef types; Time goes from its
    ''' stored text to a Date.
    ''' </summary>
    Public Sub GetRow(ByVal RowIndex As Integer, _
        ByRef Time As Date, _
        ByRef Line As String, _
        ByRef Note As String, _
        ByRef Type As Integer, _
        ByRef Ex As Exception)

        Dim ThisRow As DataRow
        ThisRow = Rows(RowIndex)
        Time = ThisRow.Item("Time")
        Line = ThisRow.Item("Line")
        Note = ThisRow.Item("Note")
        Type = ThisRow.Item("Type")

        Ex = DefaultIfNull(ThisRow.Item("Exception"), DirectCast(Nothing, Exception))
    End Sub
    ''' <summary>
    ''' Returns Nothing for a column the table lacks, so callers can ask for optional columns of a
    ''' custom table without an exception.
    ''' </summary>
    Public Function GetRowValue(ByVal RowIndex As Integer, ByVal ColumnName As String) As Object
        If Not ContainsColumn(ColumnName) Then Return Nothing
        Dim ThisRow As DataRow = Rows(RowIndex)
        Return Common.IfNull(ThisRow.Item(ColumnName))
    End Function

    ''' <summary>
    ''' Default property that indexes rows in insertion order. An index outside 0 to Count - 1
    ''' throws from the row collection.
    ''' </summary>
    Default Public ReadOnly Property Rows(ByVal Index As Integer) As DataRow
        Get
            SyncLock Log
                Return Log.Rows(Index)
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Removes rows from index 0, the oldest entries, until at most Count remain, and returns how
    ''' many were removed. For example, with 130 rows and Count 100 it deletes 30; when Count is at
    ''' or above the row count it deletes none and returns 0.
    ''' </summary>
    Public Function Trim(ByVal Count As Integer) As Integer
        Dim DeletedCount As Integer

        SyncLock Log
            While Log.Rows.Count > Count
                Log.Rows(0).Delete()
                DeletedCount += 1
            End While
        End SyncLock

        Return DeletedCount
    End Function

    ''' <summary>
    ''' GetRowValue uses this to tell which optional columns a custom table has.
    ''' </summary>
    Public ReadOnly Property ContainsColumn(ByVal ColumnName As String) As Boolean
        Get
            SyncLock Log
                Return Log.Columns.Contains(ColumnName)
            End SyncLock
        End Get
    End Property


    ''' <summary>
    ''' Crash entries enable SplitException, but splitting only happens when Message is empty. With
    ''' a message, a single row carries both the message and Ex.
    ''' </summary>
    Public Sub LogCrash(ByVal Message As String, ByVal Ex As Exception)
        WriteToLog(Message, EntryType.CrashNote, , Ex, True, False)
    End Sub

    ''' <summary>
    ''' Unwraps one level of TargetInvocationException, as raised by reflection calls, so that the
    ''' inner exception decides the severity.
    ''' </summary>
    Public Sub LogException(ByVal Ex As Exception)
        If TypeOf Ex Is Reflection.TargetInvocationException Then Ex = CType(Ex, Reflection.TargetInvocationException).InnerException
        ' The warning test comes first, so an exception that matches both types is logged as a
        ' warning. Anything else becomes a crash whose message is prefixed.
        If TypeOf Ex Is ACCTivateWarningException Then
            LogNote(CType(Ex, ACCTivateWarningException).Message, EntryType.WarningNote, False, Ex)
        ElseIf TypeOf Ex Is ACCTivateException Then
            LogNote(CType(Ex, ACCTivateException).Message, EntryType.ErrorNote, False, Ex)
        Else
            LogCrash("Exception encountered: " & Ex.Message, Ex)
        End If
    End Sub

    ''' <summary>
    ''' Returns DBNull for a missing column. In Visual Basic, DBNull &amp; "" yields "", so
    ''' FormatContext treats a missing column as empty.
    ''' </summary>
    Private Function GetValue(ByVal Row As DataRow, ByVal ColumnName As String) As Object
        Return If(Row.Table.Columns.Contains(ColumnName), Row(ColumnName), DBNull.Value)
    End Function

    Private Function FormatContext(ByVal NewRow As DataRow) As String
        Dim Content As New System.Text.StringBuilder()
        Content.Append(" (")
        If GetValue(NewRow, "SubdocumentID") & "" <> "" Then Content.Append("Subdocument '" & NewRow("SubdocumentID") & "' ")
        If GetValue(NewRow, "Source") & "" <> "" Then Content.Append("Source '" & NewRow("Source") & "' ")
        If GetValue(NewRow, "Line") & "" <> "" Then Content.Append("Line #" & NewRow("Line") & " ")
        If GetValue(NewRow, "LineColumn") & "" <> "" Then Content.Append("Col #" & NewRow("LineColumn") & " ")
        If GetValue(NewRow, "ID") & "" <> "" Then Content.Append("ID '" & NewRow("ID") & "' ")
        If GetValue(NewRow, "Table") & "" <> "" Then Content.Append("Table '" & NewRow("Table") & "' ")
        If GetValue(NewRow, "Column") & "" <> "" Then
            Content.Append("Column '" & NewRow("Column") & "' ")

            ' Equal values print once, and this includes the case where both are empty, which
            ' prints Value ''. Values that differ print both parts.
            If GetValue(NewRow, "ConvertedValue") & "" = GetValue(NewRow, "OriginalValue") & "" Then
                Content.Append("Value '" & NewRow("OriginalValue") & "' ")
            Else
                If GetValue(NewRow, "OriginalValue") & "" <> "" _
                    Or GetValue(NewRow, "ConvertedValue") & "" <> "" Then
                    Content.Append("Original Value '" & GetValue(NewRow, "OriginalValue") & "' ")
                    Content.Append("Converted Value '" & GetValue(NewRow, "ConvertedValue") & "' ")
                End If
            End If

        End If

        ' A length of 2 means only " (" was added, so there is no context and an empty string is
        ' returned. Otherwise the trailing space is replaced by the closing parenthesis.
        If Content.Length > 2 Then
            Content.Length = Content.Length - 1
            Content.Append(")")
            Return Content.ToString
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Public entry for information, warning and error notes; PopUp is stored only when the table
    ''' has that column. NoDuplicates skips a row whose full Note, context suffix included, already
    ''' exists.
    ''' </summary>
    Public Sub LogNote(ByVal Message As String, ByVal NoteTypeValue As EntryType, Optional ByVal NoDuplicates As Boolean = False, Optional ByVal Ex As Exception = Nothing, Optional ByVal PopUp As Boolean = False)
        WriteToLog(Message, NoteTypeValue, NoDuplicates, Ex, False, PopUp)
    End Sub

    ''' <summary>
    ''' Writes rows for the message, or, only when Message is empty, for the exception text; it
    ''' never writes rows for both. The shared log and the signal still run when AddLogRow rejected
    ''' a duplicate.
    ''' </summary>
    Private Sub WriteToLog(ByVal Message As String, ByVal NoteTypeValue As EntryType, Optional ByVal NoDuplicates As Boolean = False, Optional ByVal Ex As Exception = Nothing, Optional ByVal SplitException As Boolean = False, Optional ByVal PopUp As Boolean = False)
        Dim ExceptionWritten As Boolean

        '' Write regular note 
        If Message <> "" Then
            AddLogRow(Message, NoteTypeValue, NoDuplicates, Ex, PopUp)
            ExceptionWritten = True
        End If

        ' Reached only with an empty Message, so ExceptionWritten is still False here and the
        ' first exception row receives Ex.
        If Message = "" AndAlso Not Ex Is Nothing Then
            '' Write message of Exception (and breaks it into sentence and width constrained lines if not wide enough if requested)
            If SplitException Then
                ' Each line of the exception message is split on its own, so pieces never cross a
                ' line break. A blank line still adds one row with an empty message, because the
                ' Do loop runs once before its test.
                Dim Lines As String() = Split(Ex.Message, Environment.NewLine)
                For Lx As Integer = 0 To Lines.Length - 1
                    Dim LineMsg As String = Lines(Lx).Trim()
                    Do
                        Dim Line As String
                        ' Each piece is at most 80 characters. If a piece is over 60 characters
                        ' and more text follows, it is cut back to the last '.', ',', ':' or
                        ' space found after its first character; otherwise it stays whole.
                        ' For example, a 100-character line with its last space at index 72
                        ' gives a 72-character row. The remaining 28 characters start at that
                        ' space, which is then trimmed. A cut at '.', ',' or ':' leaves that
                        ' character at the start of the next piece, because Trim only removes
                        ' spaces.
                        Line = LineMsg.Substring(0, If(LineMsg.Length >= 80, 80, LineMsg.Length))
                        If Line.Length > 60 AndAlso Line <> LineMsg Then
                            Dim Cut As Integer = Line.LastIndexOfAny(New Char() {"."c, ","c, ":"c, " "c})
                            If Cut > 0 Then Line = Line.Substring(0, Cut)
                        End If
                        LineMsg = LineMsg.Remove(0, Line.Length).Trim()
                        ' Split pieces always allow duplicates, so NoDuplicates has no effect on
                        ' this path. Only the first piece carries the Exception object; later
                        ' pieces get Nothing.
                        AddLogRow(Line.Trim, NoteTypeValue, False, If(ExceptionWritten, Nothing, Ex))
                        ExceptionWritten = True
                    Loop While LineMsg.Length > 0
                Next
            Else
                AddLogRow(Ex.Message, NoteTypeValue, NoDuplicates, If(ExceptionWritten, Nothing, Ex))
                ExceptionWritten = True
            End If
        End If

        ' The shared log receives the message text only when there is no exception. With an
        ' exception it receives an empty message and Ex.
        If m_WriteToSharedLog Then ErrorLog.MsgLog(m_LogHeader, If(Ex Is Nothing, Message, String.Empty), Ex, m_Subdirectory)

        ' Signals after every call, including calls where no row was added.
        If Not m_SignalControl Is Nothing Then m_SignalControl.Signal()
    End Sub

    ''' <summary>
    ''' Returns the new row, or Nothing when NoDuplicates found the same Note already present.
    ''' </summary>
    Private Function AddLogRow(ByVal Message As String, ByVal NoteTypeValue As EntryType, Optional ByVal NoDuplicates As Boolean = False, Optional ByVal Ex As Exception = Nothing, Optional ByVal PopUp As Boolean = False) As DataRow
        ' The row is built outside the lock, and the duplicate check and adding it to the table
        ' are locked. Time, Note and Type are always written, so any table passed to the constructor
        ' must have those columns. The other columns are optional.
        Dim LogRow As DataRow = Log.NewRow
        ' The context must be copied first, because FormatContext reads the row's context columns,
        ' already translated, to build Note.
        Context.CopyToRow(LogRow, Translations)
        LogRow("Time") = Now
        ' Note holds the message plus the context suffix, while Message keeps the bare text that
        ' MoveToErrorsList reports.
        LogRow("Note") = Message & FormatContext(LogRow)
        If LogRow.Table.Columns.Contains("Message") Then LogRow("Message") = Message
        LogRow("Type") = NoteTypeValue
        If LogRow.Table.Columns.Contains("Exception") Then LogRow("Exception") = Ex
        If LogRow.Table.Columns.Contains("PopUp") Then LogRow("PopUp") = PopUp
        SyncLock Log
            If NoDuplicates Then
                ' Find on the Note-sorted view matches the whole Note, so the same message at a
                ' different line or column does not count as a duplicate.
                If (LogByNote.Find(LogRow("Note")) >= 0) Then
                    Return Nothing
                End If
            End If
            Log.Rows.Add(LogRow)
        End SyncLock

        Return LogRow
    End Function

    ''' <summary>
    ''' Appends a fixed-width report of all rows to Filename, creating the file if needed. The table
    ''' lock is held for both passes, so no row can be added between measuring and writing.
    ''' </summary>
    Public Sub WriteLog(ByVal Filename As String)
        Dim Today As Date = Date.Today
        Dim LogWriter As System.IO.StreamWriter

        Dim LogRow As DataRow

        SyncLock Log
            Dim Note As String
            Dim Width As Integer
            Dim Row As Integer
            LogWriter = New System.IO.StreamWriter(Filename, True)
            Try
                Width = 0
                ' The first pass finds the longest Note, so that every Note cell can be padded to
                ' the same width.
                For Row = 0 To Log.Rows.Count - 1
                    LogRow = Log.Rows(Row)
                    Note = CStr(LogRow.Item("Note"))

                    If Note.Length > Width Then
                        Width = Note.Length
                    End If
                Next

                Dim TotalWidth As Integer
                '' info(19) | line ### | <note>
                TotalWidth = 5 + 19 + 1 + 5 + 1 + Width + 1

                Dim ClearString As String = New String("-"c, TotalWidth)


                ' Five slots, of which only four are filled; the empty fifth slot makes Join end
                ' each line with a trailing '|'.
                Dim RowValues(4) As String

                LogWriter.WriteLine(ClearString)
                RowValues(0) = "Level".PadRight(5)
                RowValues(1) = "Time Stamp".PadRight(19)
                RowValues(2) = "Line".PadLeft(5)
                RowValues(3) = "Note".PadRight(Width)

                LogWriter.WriteLine(Join(RowValues, "|"))
                LogWriter.WriteLine(ClearString)
                For Row = 0 To Log.Rows.Count - 1
                    LogRow = Log.Rows(Row)
                    ' Maps the stored severity number to its label. If the number matches no case,
                    ' the label keeps its previous value.
                    Select Case CType(LogRow.Item("Type"), EntryType)
                        Case EntryType.InformationNote
                            RowValues(0) = "INFO"
                        Case EntryType.WarningNote
                            RowValues(0) = "WARN"
                        Case EntryType.ErrorNote
                            RowValues(0) = "ERROR"
                        Case EntryType.CrashNote
                            RowValues(0) = "CRASH"
                    End Select
                    RowValues(0) = RowValues(0).PadRight(5)
                    ' Parses the stored time text and rewrites it in a fixed 19-character format
                    ' that sorts by date.
                    RowValues(1) = CDate(LogRow.Item("Time")).ToString("yyyy-MM-dd HH:mm:ss")

                    ' Right-aligns the line number in 5 characters; PadLeft does not cut longer
                    ' values.
                    RowValues(2) = CStr(LogRow.Item("Line"))
                    RowValues(2) = RowValues(2).PadLeft(5)

                    RowValues(3) = CStr(LogRow.Item("Note"))
                    ' Crash rows get the exception's stack trace appended after the width was
                    ' measured, so these lines can run past the dash line; PadRight never shortens
                    ' text.
                    If CInt(LogRow.Item("Type")) = EntryType.CrashNote AndAlso LogRow.Table.Columns.Contains("Exception") AndAlso Not IsDBNull(LogRow.Item("Exception")) Then
                        RowValues(3) &= CType(LogRow.Item("Exception"), Exception).StackTrace
                    End If
                    RowValues(3) = RowValues(3).PadRight(Width)

                    LogWriter.WriteLine(Join(RowValues, "|"))
                Next

            Finally
                ' Disposing flushes and closes the file even when writing a row throws.
                If Not LogWriter Is Nothing Then LogWriter.Dispose()
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Appends one line to Filename; it needs no Log instance and takes no lock.
    ''' </summary>
    Public Shared Sub WriteLog(ByVal Filename As String, ByVal Msg As String)
        Dim Today As Date = Date.Today
        Dim LogWriter As System.IO.StreamWriter

        LogWriter = New System.IO.StreamWriter(Filename, True)
        LogWriter.WriteLine(Msg)
        LogWriter.Close()
    End Sub
    ''' <summary>
    ''' Five lookup tables of display names, each with a view sorted on its key columns so that
    ''' Translate can call Find with a key array. Rows are only added or cleared. Duplicate keys are
    ''' accepted, and Find then returns one of the matching rows.
    ''' </summary>
    Public Class ColumnTranslations
        Public Sub New()
            DocumentTranslation = New DataTable()
            DocumentTranslation.Columns.Add("DocumentID", GetType(String))
            DocumentTranslation.Columns.Add("DisplayName", GetType(String))
            DocumentTranslationByDocument = New DataView(DocumentTranslation, "", "DocumentID", DataViewRowState.CurrentRows)

            SubdocumentTranslation = New DataTable()
            SubdocumentTranslation.Columns.Add("DocumentID", GetType(String))
            SubdocumentTranslation.Columns.Add("SubdocumentID", GetType(String))
            SubdocumentTranslation.Columns.Add("DisplayName", GetType(String))
            SubdocumentTranslationByDocumentSubdocument = New DataView(SubdocumentTranslation, "", "DocumentID, SubdocumentID", DataViewRowState.CurrentRows)

            TableAliases = New DataTable()
            TableAliases.Columns.Add("DocumentID", GetType(String))
            TableAliases.Columns.Add("SubdocumentID", GetType(String))
            TableAliases.Columns.Add("From", GetType(String))
            TableAliases.Columns.Add("To", GetType(String))
            TableAliasesByDocumentSubdocumentFrom = New DataView(TableAliases, "", "DocumentID, SubdocumentID, From", DataViewRowState.CurrentRows)

            TableTranslation = New DataTable()
            TableTranslation.Columns.Add("DocumentID", GetType(String))
            TableTranslation.Columns.Add("SubdocumentID", GetType(String))
            TableTranslation.Columns.Add("Table", GetType(String))
            TableTranslation.Columns.Add("DisplayName", GetType(String))
            TableTranslationByDocumentSubdocumentTable = New DataView(TableTranslation, "", "DocumentID, SubdocumentID, Table", DataViewRowState.CurrentRows)

            ColumnTranslation = New DataTable()
            ColumnTranslation.Columns.Add("DocumentID", GetType(String))
            ColumnTranslation.Columns.Add("SubdocumentID", GetType(String))
            ColumnTranslation.Columns.Add("Table", GetType(String))
            ColumnTranslation.Columns.Add("Column", GetType(String))
            ColumnTranslation.Columns.Add("DisplayName", GetType(String))
            ColumnTranslationByDocumentSubdocumentTableColumn = New DataView(ColumnTranslation, "", "DocumentID, SubdocumentID, Table, Column", DataViewRowState.CurrentRows)
        End Sub

        Public Sub Clear()
            DocumentTranslation.Rows.Clear()
            SubdocumentTranslation.Rows.Clear()
            TableAliases.Rows.Clear()
            TableTranslation.Rows.Clear()
            ColumnTranslation.Rows.Clear()
        End Sub

        ''' <summary>
        ''' A document display name is keyed by DocumentID alone.
        ''' </summary>
        Public Sub AddDocumentTranslation(ByVal DocumentID As String, ByVal DisplayName As String)
            Dim Row As DataRow = DocumentTranslation.NewRow()
            Row("DocumentID") = DocumentID
            Row("DisplayName") = DisplayName
            DocumentTranslation.Rows.Add(Row)
        End Sub

        Public Sub AddSubdocumentTranslation(ByVal DocumentID As String, ByVal SubdocumentID As String, ByVal DisplayName As String)
            Dim Row As DataRow = SubdocumentTranslation.NewRow()
            Row("DocumentID") = DocumentID
            Row("SubdocumentID") = SubdocumentID
            Row("DisplayName") = DisplayName
            SubdocumentTranslation.Rows.Add(Row)
        End Sub

        ''' <summary>
        ''' Renames a table before the table and column lookups. The target name is used as a key,
        ''' not shown as a display name.
        ''' </summary>
        Public Sub AddTableAlias(ByVal DocumentID As String, ByVal SubdocumentID As String, ByVal FromName As String, ByVal ToName As String)
            Dim Row As DataRow = TableAliases.NewRow()
            Row("DocumentID") = DocumentID
            Row("SubdocumentID") = SubdocumentID
            Row("From") = FromName
            Row("To") = ToName
            TableAliases.Rows.Add(Row)
        End Sub

        Public Sub AddTableTranslation(ByVal DocumentID As String, ByVal SubdocumentID As String, ByVal Table As String, ByVal DisplayName As String)
            Dim Row As DataRow = TableTranslation.NewRow()
            Row("DocumentID") = DocumentID
            Row("SubdocumentID") = SubdocumentID
            Row("Table") = Table
            Row("DisplayName") = DisplayName
            TableTranslation.Rows.Add(Row)
        End Sub

        Public Sub AddColumnTranslation(ByVal DocumentID As String, ByVal SubdocumentID As String, ByVal Table As String, ByVal Column As String, ByVal DisplayName As String)
            Dim Row As DataRow = ColumnTranslation.NewRow()
            Row("DocumentID") = DocumentID
            Row("SubdocumentID") = SubdocumentID
            Row("Table") = Table
            Row("Column") = Column
            Row("DisplayName") = DisplayName
            ColumnTranslation.Rows.Add(Row)
        End Sub

        Private DocumentTranslation As DataTable
        Private SubdocumentTranslation As DataTable
        Private TableAliases As DataTable
        Private TableTranslation As DataTable
        Private ColumnTranslation As DataTable

        Private TableAliasesByDocumentSubdocumentFrom As DataView
        Private DocumentTranslationByDocument As DataView
        Private SubdocumentTranslationByDocumentSubdocument As DataView
        Private TableTranslationByDocumentSubdocumentTable As DataView
        Private ColumnTranslationByDocumentSubdocumentTableColumn As DataView

        ''' <summary>
        ''' Reads the IDs from a log row, treating absent columns as empty, and passes them to the
        ''' key-based overload. Only TableDescription and ColumnDescription are ByRef, so those are
        ''' the results the caller receives.
        ''' </summary>
        Friend Sub Translate(ByVal LogRow As DataRow, _
                    ByVal DocumentDescription As String, _
                    ByVal SubdocumentDescription As String, _
                    ByRef TableDescription As String, _
                    ByRef ColumnDescription As String)
            Dim InDocumentID As String = ""
            Dim InSubdocumentID As String = ""
            Dim InTable As String = ""
            Dim InColumn As String = ""
            If LogRow.Table.Columns.Contains("DocumentID") Then InDocumentID = CStr(LogRow("DocumentID"))
            If LogRow.Table.Columns.Contains("SubdocumentID") Then InSubdocumentID = CStr(LogRow("SubdocumentID"))
            If LogRow.Table.Columns.Contains("Table") Then InTable = CStr(LogRow("Table"))
            If LogRow.Table.Columns.Contains("Column") Then InColumn = CStr(LogRow("Column"))
            DocumentDescription = InDocumentID
            SubdocumentDescription = InSubdocumentID
            TableDescription = InTable
            ColumnDescription = InColumn
            Translate(InDocumentID, InSubdocumentID, InTable, InColumn, DocumentDescription, SubdocumentDescription, TableDescription, ColumnDescription)
        End Sub

        ''' <summary>
        ''' Looks up each name in order, and every lookup keys on the raw document and subdocument
        ''' IDs, not on their display names. The table name is first replaced by its alias, and both
        ''' the table and column lookups then use that name. Example: an alias from ORD to Orders
        ''' for document D, plus a translation of (D, sub, Orders) to Sales orders, turns table ORD
        ''' into Sales orders.
        ''' </summary>
        Friend Sub Translate(ByVal InDocumentID As String, _
            ByVal InSubdocumentID As String, _
            ByVal InTable As String, _
            ByVal InColumn As String, _
            ByRef OutDocumentID As String, _
            ByRef OutSubdocumentID As String, _
            ByRef OutTable As String, _
            ByRef OutColumn As String)
            Dim RowIndex As Integer

            RowIndex = DocumentTranslationByDocument.Find(New Object() {InDocumentID})
            If RowIndex >= 0 Then
                OutDocumentID = CStr(DocumentTranslationByDocument(RowIndex).Row("DisplayName"))
            Else
                OutDocumentID = InDocumentID
            End If

            RowIndex = SubdocumentTranslationByDocumentSubdocument.Find(New Object() {InDocumentID, InSubdocumentID})
            If RowIndex >= 0 Then
                OutSubdocumentID = CStr(SubdocumentTranslationByDocumentSubdocument(RowIndex).Row("DisplayName"))
            Else
                OutSubdocumentID = InSubdocumentID
            End If

            ' The alias changes only InTable. Without a table translation, OutTable becomes the
            ' aliased name rather than the original one.
            RowIndex = TableAliasesByDocumentSubdocumentFrom.Find(New Object() {InDocumentID, InSubdocumentID, InTable})
            If RowIndex >= 0 Then
                InTable = CStr(TableAliasesByDocumentSubdocumentFrom(RowIndex).Row("To"))
            End If

            RowIndex = TableTranslationByDocumentSubdocumentTable.Find(New Object() {InDocumentID, InSubdocumentID, InTable})
            If RowIndex >= 0 Then
                OutTable = CStr(TableTranslationByDocumentSubdocumentTable(RowIndex).Row("DisplayName"))
            Else
                OutTable = InTable
            End If

            ' When no column translation matches, OutColumn keeps whatever value the caller put in
            ' it before the call.
            RowIndex = ColumnTranslationByDocumentSubdocumentTableColumn.Find(New Object() {InDocumentID, InSubdocumentID, InTable, InColumn})
            If RowIndex >= 0 Then
                OutColumn = CStr(ColumnTranslationByDocumentSubdocumentTableColumn(RowIndex).Row("DisplayName"))
            Else
                OutColumn = OutColumn
            End If

        End Sub

    End Class


    '' Represents the current location in the Context are we working on for errors/warnings/notes
    Public Class LogContext
        Public TemplateID As String
        Public DocumentID As String
        Public SubdocumentID As String
        Public Source As String
        Public Line As String
        Public LineColumn As String

        Public ID As String

        Public Table As String
        Public Column As String

        Public OriginalValue As String
        Public ConvertedValue As String
        Public DocType As String
        Public DocNumber As String

        ''' <summary>
        ''' Writes the context into whichever of these columns the row's table has. Unset fields
        ''' become empty strings, so FormatContext treats them as absent. DocumentID, SubdocumentID,
        ''' Table and Column are written as their translated names.
        ''' </summary>
        Public Sub CopyToRow(ByVal Row As DataRow, ByVal Translations As ColumnTranslations)
            Dim DocumentDescription As String = ""
            Dim SubdocumentDescription As String = ""
            Dim TableDescription As String = ""
            Dim ColumnDescription As String = ""

            GetTableColumnDescriptions(Translations, DocumentDescription, SubdocumentDescription, TableDescription, ColumnDescription)

            If Row.Table.Columns.Contains("TemplateID") Then Row("TemplateID") = If(TemplateID, "")
            If Row.Table.Columns.Contains("DocumentID") Then Row("DocumentID") = If(DocumentDescription, "")
            If Row.Table.Columns.Contains("SubdocumentID") Then Row("SubdocumentID") = If(SubdocumentDescription, "")
            If Row.Table.Columns.Contains("Source") Then Row("Source") = If(Source, "")
            If Row.Table.Columns.Contains("Line") Then Row("Line") = If(Line, "")
            If Row.Table.Columns.Contains("LineColumn") Then Row("LineColumn") = If(LineColumn, "")

            If Row.Table.Columns.Contains("ID") Then Row("ID") = If(ID, "")

            If Row.Table.Columns.Contains("Table") Then Row("Table") = If(TableDescription, "")
            If Row.Table.Columns.Contains("Column") Then Row("Column") = If(ColumnDescription, "")

            If Row.Table.Columns.Contains("OriginalValue") Then Row("OriginalValue") = If(OriginalValue, "")
            If Row.Table.Columns.Contains("ConvertedValue") Then Row("ConvertedValue") = If(ConvertedValue, "")

            If Row.Table.Columns.Contains("DocType") Then Row("DocType") = If(DocType, "")
            If Row.Table.Columns.Contains("DocNumber") Then Row("DocNumber") = If(DocNumber, "")
        End Sub
        ''' <summary>
        ''' Starts from the raw fields and lets Translate overwrite them; with Translations set to
        ''' Nothing, the raw values come back unchanged.
        ''' </summary>
        Public Sub GetTableColumnDescriptions(ByVal Translations As ColumnTranslations, ByRef DocumentDescription As String, ByRef SubdocumentDescription As String, ByRef TableDescription As String, ByRef ColumnDescription As String)
            DocumentDescription = DocumentID
            SubdocumentDescription = SubdocumentID
            TableDescription = Table
            ColumnDescription = Column
            If Not Translations Is Nothing Then
                Translations.Translate(DocumentID, SubdocumentID, Table, Column, DocumentDescription, SubdocumentDescription, TableDescription, ColumnDescription)
            End If
        End Sub
        ''' <summary>
        ''' Each Open method changes this context immediately and returns a section whose Close or
        ''' Dispose restores the earlier values, so a Using block limits a location to its body.
        ''' </summary>
        Public Function OpenTemplateSection(ByVal TemplateID As String, ByVal DocumentID As String) As LogContext.TemplateSection
            Return New TemplateSection(Me, TemplateID, DocumentID)
        End Function
        Public Function OpenSubdocumentSection(ByVal SubdocumentID As String) As LogContext.SubdocumentSection
            Return New SubdocumentSection(Me, SubdocumentID)
        End Function
        Public Function OpenSourceSection(ByVal Source As String) As LogContext.SourceSection
            Return New SourceSection(Me, Source)
        End Function
        ''' <summary>
        ''' The Integer line number is converted to text for the String field, so 12 becomes "12".
        ''' </summary>
        Public Function OpenLineSection(ByVal Line As Integer) As LogContext.LineSection
            Return New LineSection(Me, Line)
        End Function
        Public Function OpenSourceLocationSection(ByVal Line As String, ByVal LineColumn As String) As LogContext.SourceLocationSection
            Return New SourceLocationSection(Me, Line, LineColumn)
        End Function
        Public Function OpenIDSection(ByVal ID As String) As LogContext.IDSection
            Return New IDSection(Me, ID)
        End Function
        Public Function OpenColumnSection(ByVal Table As String, ByVal Column As String) As LogContext.ColumnSection
            Return New ColumnSection(Me, Table, Column)
        End Function
        Public Function OpenColumnValueSection(ByVal Table As String, ByVal Column As String, ByVal OriginalValue As Object, ByVal ConvertedValue As Object) As ColumnValueSection
            Return New ColumnValueSection(Me, Table, Column, OriginalValue, ConvertedValue)
        End Function
        ''' <summary>
        ''' Base for the scoped changes. Sections must close in reverse order of opening: open
        ''' Source a, then Source b, close the first and then the second, and Source ends as a
        ''' instead of its starting value.
        ''' </summary>
        Public Class Section
            Implements IDisposable

            Protected Sub New(ByVal Context As LogContext)
                Me.Context = Context
            End Sub

            Protected Context As LogContext
            Public Closed As Boolean

            ''' <summary>
            ''' Runs the restore at most once, so calling Close and then Dispose has no further
            ''' effect.
            ''' </summary>
            Public Sub Close()
                If Not Closed Then
                    Closed = True
                    Close_Internal()
                End If
            End Sub
            Protected Overridable Sub Close_Internal()

            End Sub

            Private disposedValue As Boolean = False

            ''' <summary>
            ''' Only the explicit Dispose path closes the section. With no finalizer, a section that
            ''' is never closed or disposed leaves its values in the context.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        Me.Close()
                    End If
                End If
                Me.disposedValue = True
            End Sub
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
        End Class
        ''' <summary>
        ''' Sets the template and the document together and restores both.
        ''' </summary>
        Public Class TemplateSection
            Inherits Section

            Protected PreviousTemplateID As String
            Protected PreviousDocumentID As String

            Friend Sub New(ByVal Context As LogContext, ByVal TemplateID As String, ByVal DocumentID As String)
                MyBase.New(Context)
                PreviousTemplateID = Context.TemplateID
                PreviousDocumentID = Context.DocumentID
                Context.TemplateID = TemplateID
                Context.DocumentID = DocumentID
            End Sub
            Protected Overrides Sub Close_Internal()
                Context.TemplateID = PreviousTemplateID
                Context.DocumentID = PreviousDocumentID
            End Sub
        End Class
        Public Class SubdocumentSection
            Inherits Section

            Protected PreviousSubdocumentID As String

            Friend Sub New(ByVal Context As LogContext, ByVal SubdocumentID As String)
                MyBase.New(Context)
                PreviousSubdocumentID = Context.SubdocumentID
                Context.SubdocumentID = SubdocumentID
            End Sub
            Protected Overrides Sub Close_Internal()
                Context.SubdocumentID = PreviousSubdocumentID
            End Sub
        End Class
        Public Class SourceSection
            Inherits Section

            Protected PreviousSource As String

            Friend Sub New(ByVal Context As LogContext, ByVal Source As String)
                MyBase.New(Context)
                PreviousSource = Context.Source
                Context.Source = Source
            End Sub
            Protected Overrides Sub Close_Internal()
                Context.Source = PreviousSource
            End Sub
        End Class
        Public Class LineSection
            Inherits Section
            Protected PreviousLine As String
            Friend Sub New(ByVal Context As LogContext, ByVal Line As String)
                MyBase.New(Context)
                PreviousLine = Context.Line
                Context.Line = Line
            End Sub
            Protected Overrides Sub Close_Internal()
                Context.Line = PreviousLine
            End Sub
        End Class
        Public Class SourceLocationSection
            Inherits Section

            Protected PreviousLine As String
            Protected PreviousLineColumn As String
            Friend Sub New(ByVal Context As LogContext, ByVal Line As String, ByVal LineColumn As String)
                MyBase.New(Context)
                PreviousLine = Context.Line
                PreviousLineColumn = Context.LineColumn
                Context.Line = Line
                Context.LineColumn = LineColumn
            End Sub
            Protected Overrides Sub Close_Internal()
                Context.Line = PreviousLine
                Context.LineColumn = PreviousLineColumn
            End Sub
        End Class
        Public Class IDSection
            Inherits Section

            Protected PreviousID As String

            Friend Sub New(ByVal Context As LogContext, ByVal ID As String)
                MyBase.New(Context)
                PreviousID = Context.ID
                Context.ID = ID
            End Sub
            Protected Overrides Sub Close_Internal()
                Context.ID = PreviousID
            End Sub
        End Class

        Public Class ColumnSection
            Inherits Section

            Protected PreviousTable As String
            Protected PreviousColumn As String
            Friend Sub New(ByVal Context As LogContext, ByVal Table As String, ByVal Column As String)
                MyBase.New(Context)
                PreviousTable = Context.Table
                PreviousColumn = Context.Column
                Context.Table = Table
                Context.Column = Column
            End Sub
            Protected Overrides Sub Close_Internal()
                Context.Table = PreviousTable
                Context.Column = PreviousColumn
            End Sub
        End Class
        ''' <summary>
        ''' Stores both values as text, with a Nothing value becoming an empty string. When the
        ''' texts are equal, FormatContext prints a single Value part.
        ''' </summary>
        Public Class ColumnValueSection
            Inherits Section

            Protected PreviousTable As String
            Protected PreviousColumn As String
            Protected PreviousOriginalValue As String
            Protected PreviousConvertedValue As String
            Friend Sub New(ByVal Context As LogContext, ByVal Table As String, ByVal Column As String, ByVal OriginalValue As Object, ByVal ConvertedValue As Object)
                MyBase.New(Context)
                PreviousTable = Context.Table
                PreviousColumn = Context.Column
                PreviousOriginalValue = Context.OriginalValue
                PreviousConvertedValue = Context.ConvertedValue

                Context.Table = Table
                Context.Column = Column
                Context.OriginalValue = If(CStr(OriginalValue), "")
                Context.ConvertedValue = If(CStr(ConvertedValue), "")
            End Sub
            Protected Overrides Sub Close_Internal()
                Context.Table = PreviousTable
                Context.Column = PreviousColumn
                Context.OriginalValue = PreviousOriginalValue
                Context.ConvertedValue = PreviousConvertedValue
            End Sub
        End Class
    End Class
    ''' <summary>
    ''' Adds the error and crash rows, then the warning rows, to Errors through
    ''' ImportDocument.AddError. Each carries its column display name, its converted value and its
    ''' bare message. Afterwards the whole table is cleared, information notes included.
    ''' </summary>
    Public Sub MoveToErrorsList(ByRef Errors As ArrayList)
        For Each RowView As DataRowView In Me.Errors
            ACCTivate.DataExchange.Import.ImportDocument.AddError(Errors, ColumnDescription(RowView.Row), CStr(RowView("ConvertedValue")), CStr(RowView("Message")))
        Next
        For Each RowView As DataRowView In Warnings
            ACCTivate.DataExchange.Import.ImportDocument.AddError(Errors, ColumnDescription(RowView.Row), CStr(RowView("ConvertedValue")), CStr(RowView("Message")))
        Next
        Log.Clear()
    End Sub

    ''' <summary>
    ''' Translates the row's stored IDs and returns only the column display name; without a match,
    ''' this is the row's own Column value.
    ''' </summary>
    Private Function ColumnDescription(ByVal LogRow As DataRow) As String
        Dim Translation As String = ""
        Me.Translations.Translate(LogRow, "", "", "", Translation)
        Return Translation
    End Function
End Class
End Namespace
