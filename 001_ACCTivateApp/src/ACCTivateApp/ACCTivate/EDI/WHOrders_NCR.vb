' Handles warehouse order mailboxes in the "NCR" format on top of the WHOrders flow. The mailbox
' step runs the base checks, then the format check, then expands the mailbox mask to a file name
' for ProcessFile. ProcessFile runs the base setup, raises the found event, zeroes the item count,
' logs an error note and an information note, and returns False.
Imports ACCTivateApp.ACCTivate.Tables
Imports ADODB
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.EDI

    Public Class WHOrders_NCR
        Inherits WHOrders

#Region "Constructors"
        Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
            MyBase.New(User, EDIShared)
        End Sub
#End Region

        Public Overrides Function ProcessMailBox(ByVal Totals As Summary) As Boolean
            If Not MyBase.ProcessMailBox(Totals) Then Return False
            ' Runs only after the base check passes. A format that is not exactly "NCR" returns
            ' False.
            If Totals.Box.FileFormat <> "NCR" Then Return False

            ' No summary is passed here, so ProcessFile is not handed a new one.
            Return ProcessFile(EDIShared.File_ExpandMask(m_Session, m_Totals.Box), Nothing)
        End Function

        Public Overrides Function ProcessFile(FileName As String, Optional Totals As Summary = Nothing) As Boolean
            MyBase.ProcessFile(FileName, Totals)
            RaiseFoundEvent()

            ' Guarded because ProcessFile can be called directly without any summary having been
            ' set.
            If m_Totals IsNot Nothing Then m_Totals.ItemCount = 0

            RaiseLogEvent("NCR X12 940 processing has not been implemented.", ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.ErrorNote)

            RaiseLogEvent("failure", ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.InformationNote)
            ' Every NCR file is reported as failed.
            Return False
        End Function


    End Class

End Namespace
