' Writes 861 receiving advice notices as an X12 file for mailboxes whose format is NCR.
' ExportSelectedNotices reads the rows that the base ProcessFile loaded into m_rsIssueHeader. It
' writes one 861 transaction per row into a .wrk file through ExportNotice and flags each issue as
' exported inside one database transaction. The .wrk file replaces the target file only when the
' export succeeds.
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.EDI.EDIExtensions
Namespace ACCTivateApp.ACCTivate.EDI
Friend Class CustReceivingAdvice_NCR
    Inherits CustReceivingAdvice

    Public Sub New(User As ACCTivateApp.ACCTivate.User, EDIShared As EDIShared)
        MyBase.New(User, EDIShared)
    End Sub

    Public Overrides Function ProcessMailBox(Totals As Summary) As Boolean
        ' Runs only for 861 mailboxes in NCR format. The ProcessFile result is not passed on, so
        ' an accepted mailbox reports True.
        If Not MyBase.ProcessMailBox(Totals) Then Return False
        If Totals.Box.FileFormat <> "NCR" Then Return False

        ProcessFile("", Nothing)
        Return True
    End Function

    Public Overrides Function ProcessFile(FullName As String, Optional Totals As Summary = Nothing) As Boolean
        ' A False result from the base is logged as failure here; both paths below log success and
        ' return True.
        If Not MyBase.ProcessFile(FullName, Totals) Then
            RaiseLogEvent("failure", DataExchange.Log.EntryType.InformationNote)
            Return False
        End If

        'The below line is a generic event message that will simply indicate a successful completion
        'if other statuses are required by the requirement they will be displayed along with the status
        If Not m_Totals.WriteToDatabase Then
            RaiseLogEvent("success", DataExchange.Log.EntryType.InformationNote)
            Return True
        End If
        RaiseLogEvent("success", DataExchange.Log.EntryType.InformationNote)
        Return True
    End Function

    ''' <summary>Used need to provide code to export the selected notices</summary>
    ''' <param name="ExportPath">Path where the file should be exported to.</param>
    ''' <returns>Returns true if successful</returns>
    Protected Overrides Function ExportSelectedNotices(ExportPath As String) As Boolean
        Dim WasSuccessful As Boolean = True
        ' The company name from the system table is cut to 60 characters, and an empty name stops
        ' the export before any file is opened.
        Dim CompanyName As String = CStr2(m_User.Application.RunSQLReturnScalar(m_Session.Connections.ConnectionADODB, "SELECT [Name] FROM [dbo].[tbSystem]")).VBLeft(60)

        If CompanyName.IsEmpty() Then
            Throw New Exception("Unable to locate company address information.  Please check your Acctivate setup.")
        End If

        ' The interchange envelope is addressed from the partner's and the transaction's IDs, and
        ' each file takes the partner's next ICN serial number.
        Dim objX12 As New X12(m_Transaction.OurAppCode, m_Transaction.PartnerAppCode, InterchangeControlVersion.Version_3020)
        With objX12
            .SenderIIDQualifier = m_Partner.OurIDQualifier
            .SenderID = m_Partner.OurID
            .SenderAppCode = m_Transaction.OurAppCode
            .ReceiverIIDQualifier = m_Partner.PartnerIDQualifier
            .ReceiverID = m_Partner.PartnerID
            .ReceiverAppCode = m_Transaction.PartnerAppCode
            .UsageIndicator = m_Transaction.UsageIndicator
            .InterchangeControlNumber = EDIShared.GetNextSerialNumber(m_Session, "ICN", m_Partner.GUIDPartnerAsString)
        End With

        ' Output goes to a .wrk file with "*" and "~" as separators, and it is renamed to
        ' ExportPath only at the end.
        objX12.OpenX12File(ExportPath & ".wrk", False, "*", "~")

        objX12.StartGroup("RC")

        m_Totals.ItemCount = 0
        m_Totals.LineNumber = 0
        ' TotalLines is the row count, so progress counts detail lines. MoveFirst rewinds the
        ' recordset before the loop.
        m_Totals.TotalLines = m_rsIssueHeader.RecordCount
        m_rsIssueHeader.MoveFirst()

        Try
            ' The export flags are written inside one transaction that is committed only after the
            ' loop finishes.
            Using ts As Transaction = m_Session.Connections.BeginTransaction
                Dim objUpdateExportField As SqlCommand = GetExportedCMD()
                With objUpdateExportField
                    .Connection = m_Session.Connections.ConnectionADODotNet
                    .Transaction = m_Session.Connections.TransactionADODotNet
                End With

                Do Until m_rsIssueHeader.EOF
                    ' An issue with several detail lines produces one 861 per line, and its flag
                    ' is set once for each line.
                    WasSuccessful = ExportNotice(objX12, CompanyName, m_Partner.PartnerVendorID)
                    If Not WasSuccessful Then
                        Exit Do
                    End If
                    With objUpdateExportField
                        ' Each flag is set right after its notice is written, using the current
                        ' row's issue GUID.
                        .Parameters("@GUIDIssue").Value = m_rsIssueHeader.Fields("GUIDIssue").AsGUIDString().ToAdoDotNetGuid()
                        .ExecuteNonQuery()
                    End With
                    m_Totals.ItemCount += 1
                    m_Totals.LineCount += 1
                    m_Totals.LineNumber = m_Totals.ItemCount
                    m_rsIssueHeader.MoveNext()
                    RaiseLogEvent("", DataExchange.Log.EntryType.InformationNote)
                Loop
                ts.Commit()
            End Using

        Catch ex As Exception
            ' Marking failure before rethrowing keeps the Finally block from renaming a partial
            ' file.
            WasSuccessful = False
            Throw

        Finally
            ' The group and the file are closed whether or not the loop succeeded.
            objX12.EndGroup()
            objX12.CloseX12File()

            Try
                ' Deleting a target that does not exist throws, and the empty Catch ignores that.
                Kill(ExportPath)
            Catch
            Finally
                ' Only a successful run records the file name and renames the .wrk file; after a
                ' failure the .wrk file stays on disk.
                If WasSuccessful Then
                    m_Totals.FileName = IO.Path.GetFileName(ExportPath)
                    Rename(ExportPath & ".wrk", ExportPath)
                End If
            End Try
        End Try

        Return WasSuccessful
    End Function

    ''' <summary>
    ''' Writes one 861 transaction for the current row without moving the cursor; the caller
    ''' advances it. Text fields are cut to widths of 30, 17 and 25 characters. ProductID and _PN
    ''' are sent as the left half of a split at "-REP".
    ''' </summary>
    Private Function ExportNotice(ByRef objX12 As X12, CompanyName As String, PartnerVendorID As String) As Boolean
        With objX12
            CompanyName = "Contoso Services LLC"
            .StartTransaction("861")
            .WriteLine("BRA", m_rsIssueHeader.Fields("_BRA01").AsString(-1).VBLeft(30), m_rsIssueHeader.Fields("StatusChangedDate").AsNCRDate(True), "00", "1", m_rsIssueHeader.Fields("StatusChangedDate").AsNCRTime(True))
            .WriteLine("REF", "RZ", m_rsIssueHeader.Fields("_RZ").AsString(-1).VBLeft(30))     '-- 1407 Case
            .WriteLine("REF", "SH", m_rsIssueHeader.Fields("_TRACK").AsString(-1).VBLeft(30))     '-- 1407 Tracking
            .WriteLine("REF", "IL", m_rsIssueHeader.Fields("_IL").AsString(-1).VBLeft(30))
            .WriteLine("REF", "ZZ", m_rsIssueHeader.Fields("_ZZ").AsString(-1).VBLeft(30))
            .WriteLine("REF", "VR", m_rsIssueHeader.Fields("_VR").AsString(-1).VBLeft(30))
            .WriteLine("DTM", "097", m_rsIssueHeader.Fields("DateOpened").AsNCRDate(True))
            .WriteLine("TD5", "", "2", m_rsIssueHeader.Fields("_TD503").AsString(-1).VBLeft(17), "", "", "", "", m_rsIssueHeader.Fields("_TD505").AsString(-1).VBLeft(25))
            .WriteLine("N1", "ST", CompanyName)
            .WriteLine("RCD", "1", m_rsIssueHeader.Fields("QtyOrdered").AsEDINumberString(), "EA")
            .WriteLine("LIN", "1", "PN", m_rsIssueHeader.Fields("ProductID").AsString(-1).SplitAt("-REP", True, False, True).LeftHalf.VBLeft(30), "BP", m_rsIssueHeader.Fields("_PN").AsString(-1).SplitAt("-REP", True, False, True).LeftHalf.VBLeft(30))
            .WriteLine("PID", "F", "", "", "", m_rsIssueHeader.Fields("ProductDescription").AsString(-1))
            .WriteLine("PO4", "1")
            .WriteLine("REF", "SE", m_rsIssueHeader.Fields("SerialNumber").AsString(-1))
            .WriteLine("DTM", "050", m_rsIssueHeader.Fields("StatusChangedDate").AsNCRDate(True))
            .WriteLine("TD3", "AF")
            .WriteLine("N1", "SF", "NCR")
            .WriteLine("CTT", "1", "1")
            .EndTransaction()
        End With
        Return True
    End Function

    ''' <summary>
    ''' Setting _Exported861 to 1 removes the issue from every later submit selection of NoticeSQL.
    ''' </summary>
    Private Function GetExportedCMD() As SqlCommand
        ' The parameter has no value yet. ExportSelectedNotices assigns the connection, the
        ' transaction and each row's GUID before running it.
        Dim objSQLCmd As SqlCommand =
            Common.SQLCommand_CreateWithParameters(
                "UPDATE [dbo].[tbIssue] SET [_Exported861]=1 WHERE [GUIDIssue]=@GUIDIssue",
                New SqlParameter() {New SqlParameter("@GUIDIssue", SqlDbType.UniqueIdentifier)}, False)
        Return objSQLCmd
    End Function
End Class
End Namespace
