' Stand-in for the CYMAX general-ledger COM objects that GLBatch.vb creates with CreateObject:
' GLBatch, GLJournal and PeriodDef, with the ProgIds the code names. The ledger itself is not
' here: a batch that balances is given the next batch number and written as lines to
' GLBatches.txt in the ledger's data folder.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace CYMAX

    ''' <summary>What the three objects share once connected: the data folder of the ledger.</summary>
    Friend Class LedgerSession
        Public Shared ReadOnly Sessions As New List(Of LedgerSession)
        Public DataPath As String
        Public CompanyID As String
    End Class

    Public MustInherit Class LedgerObject
        Friend Session As LedgerSession
        Public Property ErrorNo As Integer
        Public Property ErrorField As String = ""
        Public Property ErrorLine As Integer

        Public Function ConnectExisting(ByVal SessionID As Integer) As Integer
            If SessionID < 0 OrElse SessionID >= LedgerSession.Sessions.Count Then
                ErrorNo = -1
                Return -1
            End If
            Session = LedgerSession.Sessions(SessionID)
            Return 0
        End Function

        ''' <summary>
        ''' Open in this stub opens nothing and ignores all three flags. Its only failure is a
        ''' missing session, which sets ErrorNo to -1.
        ''' </summary>
        Public Function Open(ByVal ReadOnlyMode As Boolean, ByVal Exclusive As Boolean, ByVal NoLock As Boolean) As Integer
            If Session Is Nothing Then
                ErrorNo = -1
                Return -1
            End If
            Return 0
        End Function

        Public Sub Close()
        End Sub

        ''' <summary>
        ''' Disconnect only drops this object's reference. The session stays in Sessions, so its
        ''' number can still be joined with ConnectExisting.
        ''' </summary>
        Public Sub Disconnect()
            Session = Nothing
        End Sub
    End Class

    <ProgId("CYMAX.GLJournal.1")>
    Public Class GLJournal
        Inherits LedgerObject
        Public Property JournalID As String = ""

        ''' <summary>0 when the journal can take postings.</summary>
        Public Function Find(ByVal Mode As Integer) As Integer
            ' Mode is ignored. Any journal whose ID is not blank counts as found, without being
            ' looked up in a ledger.
            Return If(JournalID.Trim = "", 1, 0)
        End Function
    End Class

    <ProgId("CYMAX.PeriodDef.1")>
    Public Class PeriodDef
        Inherits LedgerObject
        Public Property Year As Integer

        ''' <summary>Calendar months are the ledger's periods.</summary>
        Public Function FindPeriodForDate(ByVal TransactionDate As Date) As Integer
            Year = TransactionDate.Year
            Return TransactionDate.Month
        End Function
    End Class

    <ProgId("CYMAX.GLBatch.1")>
    Public Class GLBatch
        Inherits LedgerObject

        Private Class Line
            Public RecordID As Integer
            Public Account As String = ""
            Public Amount As Decimal
            Public LineDate As Date
            Public Desc As String = ""
            Public Document As String = ""
        End Class

        Private m_Lines As New List(Of Line)
        Public Property BatchID As Integer
        Public Property UserRef As String = ""
        Public Property Desc As String = ""
        Public Property Journal As String = ""
        Public Property Year As Integer
        Public Property Period As Integer
        Public Property TrnCnt As Integer

        ''' <summary>Opens the ledger in DataPath and returns the session number the other objects join.</summary>
        Public Function ConnectNew(ByVal DataPath As String, ByVal LogonID As String, ByVal Password As String, ByVal CompanyID As String, ByVal Flag As Boolean) As Integer
            If Not Directory.Exists(DataPath) Then
                ErrorNo = -2
                Return -1
            End If
            Session = New LedgerSession With {.DataPath = DataPath, .CompanyID = CompanyID}
            LedgerSession.Sessions.Add(Session)
            Return LedgerSession.Sessions.Count - 1
        End Function

        Public Sub Clear()
            m_Lines.Clear()
            BatchID = 0
            TrnCnt = 0
        End Sub

        ''' <summary>Adds Count lines and returns the number of lines.</summary>
        Public Function LineAdd(ByVal Count As Integer) As Integer
            For i As Integer = 1 To Count
                m_Lines.Add(New Line)
            Next
            Return m_Lines.Count
        End Function

        Public Sub LineDelete(ByVal Index As Integer)
            m_Lines.RemoveAt(Index)
        End Sub

        Public Property LnRecordID(ByVal Index As Integer) As Integer
            Get
                Return m_Lines(Index).RecordID
            End Get
            Set(ByVal Value As Integer)
                m_Lines(Index).RecordID = Value
            End Set
        End Property

        Public Property LnAccount(ByVal Index As Integer) As String
            Get
                Return m_Lines(Index).Account
            End Get
            Set(ByVal Value As String)
                m_Lines(Index).Account = Value
            End Set
        End Property

        Public Property LnAmount(ByVal Index As Integer) As Decimal
            Get
                Return m_Lines(Index).Amount
            End Get
            Set(ByVal Value As Decimal)
                m_Lines(Index).Amount = Value
            End Set
        End Property

        Public Property LnDate(ByVal Index As Integer) As Date
            Get
                Return m_Lines(Index).LineDate
            End Get
            Set(ByVal Value As Date)
                m_Lines(Index).LineDate = Value
            End Set
        End Property

        Public Property LnDesc(ByVal Index As Integer) As String
            Get
                Return m_Lines(Index).Desc
            End Get
            Set(ByVal Value As String)
                m_Lines(Index).Desc = Value
            End Set
        End Property

        Public Property LnDocument(ByVal Index As Integer) As String
            Get
                Return m_Lines(Index).Document
            End Get
            Set(ByVal Value As String)
                m_Lines(Index).Document = Value
            End Set
        End Property

        ''' <summary>
        ''' Posts the batch: 0 when its lines balance and each has an account, with BatchID set;
        ''' otherwise ErrorNo, ErrorField and ErrorLine tell what is wrong.
        ''' </summary>
        Public Function Insert() As Integer
            For i As Integer = 0 To m_Lines.Count - 1
                If m_Lines(i).Account.Trim = "" Then
                    ErrorNo = 1
                    ErrorField = "Account"
                    ErrorLine = i + 1
                    Return ErrorNo
                End If
            Next
            If m_Lines.Sum(Function(L) L.Amount) <> 0 Then
                ErrorNo = 2
                ErrorField = "Amount"
                ErrorLine = m_Lines.Count
                Return ErrorNo
            End If
            Dim FileName As String = Path.Combine(Session.DataPath, "GLBatches.txt")
            Dim Posted As String() = If(File.Exists(FileName), File.ReadAllLines(FileName), New String() {})
            BatchID = Posted.Select(Function(L) CInt(L.Split(ControlChars.Tab)(0))).DefaultIfEmpty(0).Max + 1
            File.AppendAllLines(FileName, m_Lines.Select(Function(L) String.Join(ControlChars.Tab, BatchID, Session.CompanyID, Journal, Year, Period, UserRef, Desc, L.Account, L.Amount, L.LineDate.ToString("yyyy-MM-dd"), L.Desc, L.Document)))
            Return 0
        End Function
    End Class

End Namespace
