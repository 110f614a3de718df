' Base for EDI order processing whose overridable methods accept mailboxes and files, keeping a
' shared Summary that protected helpers report through the upload, found-item and log events.
Imports ADODB
Namespace ACCTivateApp.ACCTivate.EDI
    Public Class WHOrders
        'EDI...
        Protected m_EDI As EDIShared
        Protected m_User As User
        Protected m_Session As Session
        Protected m_Totals As Summary
        'Processing...
        Public Event FTPUpload(FullName As String)
        Public Event FoundItem(Totals As Summary)
        Public Event LogInfo(Message As String, EntryType As ACCTivate.DataExchange.Log.EntryType)
        Public Sub New(User As User, EDIShared As EDIShared)
            m_User = EDIShared.User
            m_EDI = EDIShared
            m_Session = m_EDI.Session
        End Sub
        Public Overridable Function ProcessMailBox(Totals As Summary) As Boolean
            m_Totals = Totals
            ' The totals are stored before the check, so later events report them; any transaction
            ' ID other than "940" returns False.
            Return (m_Totals.Box.TransactionID = "940")
        End Function
        Public Overridable Function ProcessFile(FullName As String, Optional Totals As Summary = Nothing) As Boolean
            ' Omitted totals keep those stored by ProcessMailBox, so calling that first supplies
            ' the summary.
            If Totals IsNot Nothing Then m_Totals = Totals
            Return True
        End Function
        Protected Sub RaiseFTPUploadEvent(FullName As String)
            RaiseEvent FTPUpload(FullName)
        End Sub
        Protected Sub RaiseFoundEvent()
            ' Sends whatever Summary was last stored, which is Nothing if no totals were ever
            ' supplied.
            RaiseEvent FoundItem(m_Totals)
        End Sub
        Protected Sub RaiseLogEvent(Message As String, EntryType As ACCTivate.DataExchange.Log.EntryType)
            RaiseEvent LogInfo(Message, EntryType)
        End Sub
    End Class
End Namespace
