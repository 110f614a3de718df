' Runs the base 861 selection and then always reports that receiving advice processing is not
' implemented, returning False.
Namespace ACCTivateApp.ACCTivate.EDI
Friend Class CustReceivingAdvice_TabDelimited
    Inherits CustReceivingAdvice

    Public Sub New(User As ACCTivateApp.ACCTivate.User, EDIShared As EDIShared)
        MyBase.New(User, EDIShared)
    End Sub

    Public Overrides Function ProcessMailBox(Totals As Summary) As Boolean
        If Not MyBase.ProcessMailBox(Totals) Then Return False
        If Totals.Box.FileFormat <> "NCR" Then Return False

        ' The file name comes from expanding the mailbox mask.
        Return ProcessFile(EDIShared.File_ExpandMask(m_Session, m_Totals.Box), Nothing)
    End Function

    Public Overrides Function ProcessFile(FileName As String, Optional Totals As Summary = Nothing) As Boolean
        ' The base result is ignored; the log entries below follow either way.
        MyBase.ProcessFile(FileName, Totals)

        RaiseFoundEvent()

        'Not Implmented
        m_Totals.ItemCount = 0
        RaiseLogEvent("{0} processing has not been implemented.".FormatWith("Customer Receiving Advice"), DataExchange.Log.EntryType.ErrorNote)

        RaiseLogEvent("failure", DataExchange.Log.EntryType.InformationNote)
        Return False
    End Function
End Class
End Namespace
