' Collects GLTransactionLine objects for one journal entry and posts them to an external ledger as
' a single batch, using late-bound COM objects created by ProgID. A caller sets User, Connections,
' the path, logon, company, journal, date, Module, TransactionType and Reference, adds lines with
' AddNewLine, and then calls Post. Period, Year, Description and BatchID are written only while
' posting, and posting may permanently drop zero-amount lines from this instance. During posting,
' each account is checked through GLAccount.Validate, so Connections must reach the ledger
' database at that point.
Namespace ACCTivateApp.ACCTivate
Public Class GLBatch

    Private m_VELVATRAPath As String
    Private m_LogonID As String

    Private m_CompanyID As String
    Private m_JournalID As String
    Private m_TransactionDate As Date
    Private m_Period As Integer
    Private m_Year As Integer
    Private m_Description As String
    Private m_Reference As String
    Private m_Module As String
    Private m_TransactionType As String
    ''' <summary>
    ''' Number of live entries in the array; PostToVelvatraGL lowers it when it removes zero-amount
    ''' lines.
    ''' </summary>
    Private m_TransactionCount As Integer
    ''' <summary>
    ''' Zero-based storage that AddNewLine grows by one slot for each appended line. Only the first
    ''' m_TransactionCount entries are live.
    ''' </summary>
    Private m_GLTransactionLine() As GLTransactionLine

    ''' <summary>
    ''' Read back from the ledger batch object after posting. It stays 0 when Post has nothing to
    ''' send, and it ends up 0 when every line had a zero amount, because the batch is then never
    ''' inserted.
    ''' </summary>
    Private m_BatchID As Long

    Private m_User As ACCTivate.User
    Private m_Connections As ACCTivate.Connections

    Public Property User As ACCTivate.User
        Get
            Return m_User
        End Get
        Set(ByVal value As ACCTivate.User)
            m_User = value
        End Set
    End Property

    Public Property Connections As ACCTivate.Connections
        Get
            Return m_Connections
        End Get
        Set(ByVal value As ACCTivate.Connections)
            m_Connections = value
        End Set
    End Property

    Public Property VELVATRAPath() As String
        Get
            VELVATRAPath = m_VELVATRAPath
        End Get
        Set(ByVal value As String)
            m_VELVATRAPath = value
        End Set
    End Property

    Public Property LogonID As String
        Get
            Return m_LogonID
        End Get
        Set(ByVal value As String)
            m_LogonID = value
        End Set
    End Property

    Public Property CompanyID As String
        Get
            Return m_CompanyID
        End Get
        Set(ByVal value As String)
            m_CompanyID = value
        End Set
    End Property

    Public Property JournalID As String
        Get
            Return m_JournalID
        End Get
        Set(ByVal value As String)
            m_JournalID = value
        End Set
    End Property

    Public Property TransactionDate As Date
        Get
            Return m_TransactionDate
        End Get
        Set(ByVal value As Date)
            m_TransactionDate = value
        End Set
    End Property

    Public Property Reference As String
        Get
            Return m_Reference
        End Get
        Set(ByVal value As String)
            m_Reference = value
        End Set
    End Property

    Public Property [Module] As String
        Get
            Return m_Module
        End Get
        Set(ByVal value As String)
            m_Module = value
        End Set
    End Property

    Public Property TransactionType As String
        Get
            Return m_TransactionType
        End Get
        Set(ByVal value As String)
            m_TransactionType = value
        End Set
    End Property

    ''' <summary>
    ''' Period, Year and Description are filled by PostToVelvatraGL, not by the caller.
    ''' </summary>
    Public ReadOnly Property Period As Integer
        Get
            Return m_Period
        End Get
    End Property

    Public ReadOnly Property Year As Integer
        Get
            Return m_Year
        End Get
    End Property

    Public ReadOnly Property TransactionCount As Integer
        Get
            Return m_TransactionCount
        End Get
    End Property

    Public ReadOnly Property BatchID As Integer
        Get
            BatchID = m_BatchID
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return m_Description
        End Get
    End Property

    ''' <summary>
    ''' LineNumber is one-based. A value above TransactionCount returns Nothing, and lines flagged
    ''' as deleted are still returned.
    ''' </summary>
    Default Public ReadOnly Property TransactionLine(ByVal LineNumber As Integer) As GLTransactionLine
        Get
            If TransactionCount < LineNumber Then Return Nothing
            Return m_GLTransactionLine(LineNumber - 1)
        End Get
    End Property

    ''' <summary>
    ''' With no lines this returns True without opening any ledger connection, so BatchID stays 0.
    ''' </summary>
    Public Function Post() As Boolean

        If m_TransactionCount > 0 Then
            Return PostToVelvatraGL(m_User, m_Connections)
        Else
            Return True
        End If

    End Function

    Private Function PostToVelvatraGL(ByVal User As ACCTivate.User, ByVal Connections As ACCTivate.Connections) As Boolean

        Dim intRetVal As Long
        Dim objGLBatch As Object
        Dim glJournal As Object
        Dim glPeriod As Object
        Dim long_STid As Long
        Dim intLineID As Integer
        Dim strErrVal As String
        Dim intCount As Integer

        PostToVelvatraGL = False
        strErrVal = ""

        ' The three COM objects share one session: the batch object opens it, and the journal and
        ' period objects attach to the returned session ID.
        objGLBatch = CreateObject("CYMAX.GLBatch.1")
        glJournal = CreateObject("CYMAX.GLJournal.1")
        glPeriod = CreateObject("CYMAX.PeriodDef.1")

        ' A negative session ID means failure, and the function returns False without going
        ' through the cleanup label.
        long_STid = objGLBatch.ConnectNew(m_VELVATRAPath, m_LogonID, "", m_CompanyID, True)
        If long_STid < 0 Then
            MsgBox("Connection error " & objGLBatch.ErrorNo, 48)
            Exit Function
        End If

        intRetVal = glJournal.ConnectExisting(long_STid)    'connect journal to the batch
        If intRetVal < 0 Then
            MsgBox("Unable to open journal, error " & glJournal.ErrorNo, 48)
            GoTo PostToVelvatraGLExit
        End If
        intRetVal = glJournal.Open(False, False, False)    'open journal
        If intRetVal < 0 Then
            MsgBox("Unable to open journal, error " & glJournal.ErrorNo, 48)
            GoTo PostToVelvatraGLExit
        End If
        glJournal.JournalID = m_JournalID
        ' Find must return exactly 0 for the journal to be used. Unlike the other calls here,
        ' which fail only on negative results, any nonzero code counts as a failure.
        intRetVal = glJournal.Find(0)   'get journal defaults
        If intRetVal <> 0 Then
            MsgBox("Journal '" & m_JournalID & "' is not available for posting.", 48)
            GoTo PostToVelvatraGLExit
        End If

        intRetVal = objGLBatch.Open(False, False, False)
        If intRetVal < 0 Then
            MsgBox("Unable to open batch, error " & objGLBatch.ErrorNo, 48)
            GoTo PostToVelvatraGLExit
        End If

        intRetVal = glPeriod.ConnectExisting(long_STid)     'connect period to the batch
        If intRetVal < 0 Then
            MsgBox("Unable to open period, error " & glPeriod.ErrorNo, 48)
            GoTo PostToVelvatraGLExit
        End If

        intRetVal = glPeriod.Open(False, False, False)          'open period
        If intRetVal < 0 Then
            MsgBox("Unable to open period, error " & glPeriod.ErrorNo, 48)
            GoTo PostToVelvatraGLExit
        End If

        ' Period and year come from the ledger's own period definitions, not from
        ' GLAccount.GetAccountingPeriod.
        m_Period = glPeriod.FindPeriodForDate(m_TransactionDate)
        m_Year = glPeriod.Year

        m_Description = m_Module & " " & m_TransactionType

        objGLBatch.Clear()

        ' Setting BatchID to 0 before Insert lets the ledger assign the ID, which is read back
        ' afterwards. UserRef is cut to 6 characters and desc to 30.
        objGLBatch.BatchID = 0
        objGLBatch.UserRef = Left$(Trim$(m_Reference), 6)
        objGLBatch.desc = Left$(Trim$(m_Description), 30)
        objGLBatch.Journal = m_JournalID
        objGLBatch.Year = m_Year
        objGLBatch.Period = m_Period

        ' A year or period of zero or less means the date matched no usable period, so the post is
        ' abandoned through the error handler.
        If objGLBatch.Year <= 0 Or objGLBatch.Period <= 0 Then
            MsgBox("Cannot post to the accounting period for " & m_TransactionDate, 48)
            GoTo PostToVelvatraGLError
        End If

        ' Every line's account is checked first, and the first unknown account aborts the whole
        ' post before Insert is called.
        For intCount = 0 To m_TransactionCount - 1
            If Not GLAccount.Validate(User, Connections, m_GLTransactionLine(intCount).AccountID, strErrVal) Then GoTo PostToVelvatraGLError

            ' LineAdd returns a one-based line ID, so one is subtracted when addressing the
            ' zero-based Ln* properties.
            intLineID = objGLBatch.LineAdd(1)
            objGLBatch.LnRecordID(intLineID - 1) = 0
            objGLBatch.LnAccount(intLineID - 1) = m_GLTransactionLine(intCount).AccountID
            objGLBatch.LnAmount(intLineID - 1) = m_GLTransactionLine(intCount).Amount
            objGLBatch.LnDate(intLineID - 1) = m_GLTransactionLine(intCount).TransactionDate
            objGLBatch.LnDesc(intLineID - 1) = Left(Trim$(m_GLTransactionLine(intCount).Description), 30)
            objGLBatch.LnDocument(intLineID - 1) = Left(Trim$(m_GLTransactionLine(intCount).Reference), 20)
        Next

        ' Removes zero-amount lines from both the ledger batch and this object's array so their
        ' indexes stay aligned. Decrementing intCount re-checks the same slot after the shift. For
        ' example, amounts 5, 0, 0, -5 delete index 1 twice, leaving 5, -5 and a count of 2.
        intCount = 0
        Do Until intCount = m_TransactionCount
            If objGLBatch.LnAmount(intCount) = 0 Then
                objGLBatch.LineDelete(intCount)
                For intLineID = intCount To m_TransactionCount - 2
                    m_GLTransactionLine(intLineID) = m_GLTransactionLine(intLineID + 1)
                Next
                m_TransactionCount = m_TransactionCount - 1
                intCount = intCount - 1
            End If
            intCount = intCount + 1
        Loop
        ' TrnCnt is taken from the count after zero lines have been dropped.
        objGLBatch.TrnCnt = m_TransactionCount

        ' When every line was zero, nothing is inserted, yet the post still reports success.
        If m_TransactionCount <> 0 Then
            intRetVal = objGLBatch.Insert
            If intRetVal <> 0 Then GoTo PostToVelvatraGLError
        End If

        m_BatchID = objGLBatch.BatchID
        PostToVelvatraGL = True

' Shared cleanup for success, for each GoTo failure and for the error handler. Every object is
' closed before any is disconnected.
PostToVelvatraGLExit:

        objGLBatch.Close()
        glPeriod.Close()
        glJournal.Close()
        glPeriod.Disconnect()
        glJournal.Disconnect()
        objGLBatch.Disconnect()

        Exit Function

' Reports the batch object's error number, field and line together with the text from
' VelvatraXError, then jumps to cleanup so the function returns False.
PostToVelvatraGLError:
        MsgBox(m_Module & " transactions have not been posted. Posting error " & objGLBatch.ErrorNo & ", Field " & objGLBatch.ErrorField & ", Line " & objGLBatch.ErrorLine & " - " & VelvatraXError(objGLBatch.ErrorNo), 48)
        GoTo PostToVelvatraGLExit

    End Function

    ''' <summary>
    ''' Text for the ledger's posting error numbers: 1 is a line without an account, 2 a batch
    ''' that does not balance.
    ''' </summary>
    Private Function VelvatraXError(ByVal ErrorNo As Integer) As String
        Select Case ErrorNo
            Case 1 : Return "Missing account"
            Case 2 : Return "Batch does not balance"
            Case Else : Return "Ledger error " & ErrorNo
        End Select
    End Function

    Public Function AddNewLine(ByVal newTransactionLine As GLTransactionLine, Optional ByVal AppendToExistingLine As Boolean = False) As Integer

        Dim intLine As Integer
        Dim tempGLTransLine As GLTransactionLine

        If AppendToExistingLine Then
            For intLine = 1 To m_TransactionCount
                tempGLTransLine = m_GLTransactionLine(intLine - 1)
                If tempGLTransLine.AccountID = newTransactionLine.AccountID And tempGLTransLine.TransactionDate = newTransactionLine.TransactionDate And tempGLTransLine.Deleted = False Then
                    If tempGLTransLine.Description = "" Then
                        tempGLTransLine.Description = newTransactionLine.Description
                    End If
                    If tempGLTransLine.Description = newTransactionLine.Description Then
                        tempGLTransLine.Amount = tempGLTransLine.Amount + newTransactionLine.Amount
                        Exit For
                    End If
                End If
                tempGLTransLine = Nothing
            Next
        End If

        ' When the search finishes without Exit For, intLine equals m_TransactionCount + 1, which
        ' triggers the append. The value returned is then the new line's one-based number.
        If Not AppendToExistingLine Or intLine > m_TransactionCount Then
            ReDim Preserve m_GLTransactionLine(0 To m_TransactionCount)
            m_GLTransactionLine(m_TransactionCount) = newTransactionLine
            m_TransactionCount = m_TransactionCount + 1
            intLine = m_TransactionCount
        End If

        Return intLine

    End Function

    ''' <summary>
    ''' LineNumber is zero-based here, unlike in the default TransactionLine property. The line is
    ''' only flagged: it stays in the array and in the count, and AddNewLine's merge search skips
    ''' it.
    ''' </summary>
    Public Sub RemoveLine(ByVal LineNumber As Integer)
        m_GLTransactionLine(LineNumber).Delete()
    End Sub

End Class
End Namespace
