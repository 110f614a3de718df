' Selects a trading partner's customer issues and exports them as 861 receiving advice notices,
' reporting progress through events. ProcessMailBox stores the run's Summary and accepts only
' transaction 861. ProcessFile then resolves the partner and its 861 settings, and fills
' m_rsIssueHeader through NoticesRS, which builds its query with NoticeSQL. A subclass's
' ExportSelectedNotices reads those rows to write the file. The base ExportSelectedNotices returns
' False, so a file is produced only by an override, and AllowedDates separately lists the open
' dates of issues not yet exported.
Imports System.IO
Namespace ACCTivateApp.ACCTivate.EDI
Friend Class CustReceivingAdvice
    Protected m_EDI As EDIShared
    Protected m_User As ACCTivateApp.ACCTivate.User
    Protected m_Session As ACCTivateApp.ACCTivate.Session
    Protected m_Totals As Summary
    Protected m_Partner As EDIPartner
    Protected m_Transaction As EDITransaction
    Protected Const MESSAGE_BOX_TITLE As String = "Send Receiving Advice Notification"

    ''' <summary>
    ''' Issue type and status GUIDs are read from the partner's 861 settings in ProcessFile and
    ''' bound as query parameters in NoticesRS.
    ''' </summary>
    Protected m_IssueType As String = ""
    Protected m_IssueStatusCodeBefore As String = ""
    Protected m_IssueStatusCodeAfter As String = ""

    ''' <summary>
    ''' Holds the rows from NoticesRS, one per order detail line. Subclasses read it during export,
    ''' and ProcessFile resets it on each call.
    ''' </summary>
    Protected m_rsIssueHeader As ADODB.Recordset = Nothing

#Region "Events"
    Public Event FTPUpload(FullName As String)
    Public Event FoundItem(Totals As Summary)
    Public Event LogInfo(Message As String, EntryType As DataExchange.Log.EntryType)
#End Region

    Public Sub New(User As ACCTivateApp.ACCTivate.User, EDIShared As EDIShared)
        ' m_User is taken from EDIShared.User; the User argument is not stored.
        m_User = EDIShared.User
        m_EDI = EDIShared
        m_Session = m_EDI.Session
    End Sub

    Public Overridable Function ProcessMailBox(Totals As Summary) As Boolean
        m_Totals = Totals
        ' Stores Totals for later calls and reports whether the mailbox is for transaction 861;
        ' subclasses call this first and stop when it returns False.
        Return m_Totals.Box.TransactionID = "861"
    End Function

    Public Overridable Function ProcessFile(FullName As String, Optional Totals As Summary = Nothing) As Boolean
        If Totals IsNot Nothing Then m_Totals = Totals

        ' The partner is cached between calls and looked up again only when the mailbox names a
        ' different partner ID.
        If m_Partner Is Nothing OrElse m_Totals.Box.PartnerID.IsNotEqual(m_Partner.PartnerID, True) Then
            m_Partner = m_EDI.Partner(m_Totals.Box.PartnerID)
        End If

        If m_Partner Is Nothing Then
            ' This check sits outside the Try below, so a missing partner reaches the caller as an
            ' exception rather than as a False result.
            Throw New ACCTivateException("Partner {0} not found.".FormatWith(m_Totals.Box.PartnerID.QuotedText("""", False, False)))
        End If

        m_Transaction = m_Partner.TransactionInfo("861")

        RaiseFoundEvent()

        ' With no file name given, a database run builds one from the mailbox path, mask and
        ' extension with "000", and a preview run uses the mailbox's own full path.
        If FullName.IsEmpty Then
            If m_Totals.WriteToDatabase Then
                With m_Totals.Box
                    FullName = m_EDI.Mailbox_ExpandOut(.MailBoxPath, .MailBoxFileMask, .MailBoxFileExt, .TransactionID, "000", "", Nothing)
                End With
            Else
                FullName = m_Totals.Box.FullPath(False)
            End If
        End If

        m_IssueType = m_Transaction("IssueType")
        m_IssueStatusCodeBefore = m_Transaction("IssueStatusCodeBefore")
        m_IssueStatusCodeAfter = m_Transaction("IssueStatusCodeAfter")

        m_rsIssueHeader = Nothing

        Try
            'Collect Data to Export
            m_rsIssueHeader = NoticesRS(m_Totals.Box)
            ' ItemCount counts rows, not issues: an issue with three detail lines adds 3.
            If m_rsIssueHeader.HasRecords(False, False) Then
                m_Totals.ItemCount = m_rsIssueHeader.RecordCount
            Else
                m_Totals.ItemCount = 0
            End If
            ' In a preview run nothing is written. For 5 rows, ItemCount and LineCount are both 5
            ' and TotalLines is 10.
            If m_Totals.WriteToDatabase.IsFalse Then
                m_Totals.LineCount = m_rsIssueHeader.RecordCount
                m_Totals.TotalLines = m_Totals.ItemCount + m_Totals.LineCount
                RaiseLogEvent("", DataExchange.Log.EntryType.InformationNote)
                Return True
            End If

            ' No matching rows means there is nothing to export, and that counts as success.
            If m_Totals.ItemCount = 0 Then Return True

            If File.Exists(FullName) Then
                Dim Message As String = "{0} will be overwritten.{1}Do you wish to continue?".FormatWith(FullName.QuotedText("""", False, False), vbLf)
                ' The default button is No, so pressing Enter keeps the existing file and returns
                ' False.
                If (DialogResult.Yes = MessageBox.Show(Message, MESSAGE_BOX_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)) Then
                    Kill(FullName)
                Else
                    Return False
                End If
            End If

            ' The upload event fires only after the export reports success.
            If ExportSelectedNotices(FullName) Then
                RaiseFTPUploadEvent(FullName)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Errors are logged rather than rethrown, so the caller sees only False.
            RaiseLogEvent(ex.SimpleStack(), DataExchange.Log.EntryType.ErrorNote)
            RaiseLogEvent("failure", DataExchange.Log.EntryType.InformationNote)
        End Try
        Return False
    End Function

    Protected Sub RaiseFTPUploadEvent(FullName As String)
        RaiseEvent FTPUpload(FullName)
    End Sub

    Protected Sub RaiseFoundEvent()
        RaiseEvent FoundItem(m_Totals)
    End Sub

    Protected Sub RaiseLogEvent(Message As String, EntryType As DataExchange.Log.EntryType)
        RaiseEvent LogInfo(Message, EntryType)
    End Sub

    ''' <summary>Used need to provide code to export the selected notices</summary>
    ''' <param name="ExportPath">Path where the file should be exported to.</param>
    ''' <returns>Returns true if successful</returns>
    Protected Overridable Function ExportSelectedNotices(ExportPath As String) As Boolean
        ' In the base class nothing is exported, so ProcessFile returns False for any database run
        ' that has rows.
        Return False
    End Function

    ''' <summary>
    ''' Returns one short-date string per row of the not-submitted selection, ordered by open date.
    ''' Because the query yields one row per order detail line, the same date can repeat. Errors are
    ''' printed and rethrown.
    ''' </summary>
    Public Shared Function AllowedDates(Session As Session, GUIDPartner As String, IssueType As String, IssueStatusCodeBefore As String) As List(Of String)
        Try
            AllowedDates = New List(Of String)
            Dim SQLText As String = NoticeSQL(SelectionType.NotSubmitted, "i.[DateOpened]")
            Using objSQLCmd As SqlClient.SqlCommand = Common.SQLCommand_CreateWithParameters(SQLText,
                    New SqlClient.SqlParameter() {
                        New SqlClient.SqlParameter("@IssueType", IssueType),
                        New SqlClient.SqlParameter("@StatusCode", IssueStatusCodeBefore),
                        New SqlClient.SqlParameter("@GUIDPartner", GUIDPartner)}, False)
                objSQLCmd.Connection = Session.Connections.ConnectionADODotNet
                objSQLCmd.CommandTimeout = 180 '3 minutes
                Using objSQLDR As SqlClient.SqlDataReader = objSQLCmd.ExecuteReader()
                    Dim iDateOpened As Integer

                    Do While objSQLDR.Read()
                        iDateOpened = objSQLDR.GetOrdinal("DateOpened")
                        AllowedDates.Add(objSQLDR.GetDateTime(iDateOpened).ToShortDateString())
                    Loop
                End Using
            End Using
            Return AllowedDates
        Catch ex As Exception
            ex.SimpleStack().DebugPrint()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns one row per order detail line of each issue. Issues whose _Exported861 flag is set
    ''' are excluded when submitting, but not when resubmitting.
    ''' </summary>
    Private Shared Function NoticeSQL(SelectType As SelectionType, Optional OrderBy As String = "i.[DateOpened]") As String
        ' {0} takes the cross-reference type built from "C", {1} the selection criteria and {2}
        ' the leading sort column. IssueID and the detail line number always follow that column.
        Const SQLTEXT As String = "SELECT i.[GUIDIssue],i.[IssueID],i.[DateOpened],i.[DateClosed],i.[StatusChangedDate],i.[_TRACK],i.[_BRA01],i.[_RZ],i.[_PN],i.[_TD505],i.[_IL],i.[_TD503],i.[_VR],i.[_ZZ],p.[ProductID],[ProductDescription]=COALESCE(p.[Description],i.[_PN]),[SerialNumber]=d.[Reference],d.[QtyOrdered]" &
                                " FROM [dbo].[tbIssueXref] x" &
                                " LEFT JOIN [dbo].[tbIssue] i ON i.[GUIDIssue]=x.[GUIDIssue]" &
                                " LEFT JOIN [dbo].[tbCustomerInfo] c ON c.[GUIDCustomer]=x.[GUIDLink]" &
                                " LEFT JOIN [dbo].[tbOrderDetail] d ON d.[GUIDIssue]=i.[GUIDIssue]" &
                                " LEFT JOIN [dbo].[tbProduct] p ON p.[GUIDProduct]=d.[GUIDProduct]" &
                                " LEFT JOIN [dbo].[tbIssueResolutionCode] r ON r.[GUIDResolutionCode]=i.[GUIDResolutionCode]" &
                                " WHERE x.[XrefType]={0} AND i.[GUIDIssueType]=@IssueType AND c.[GUIDPartner]=@GUIDPartner {1}" &
                                " ORDER BY {2},i.[IssueID],d.[Linenumber]"

        Dim DateCriteria As String = ""
        ' Both submit modes skip exported issues and require the 'before' status. The resubmit
        ' modes ignore the export flag and status and filter only by close date or by an IssueID
        ' range.
        Select Case SelectType
            Case SelectionType.NotSubmitted : DateCriteria = "AND COALESCE([_Exported861],0)=0 AND i.[GUIDStatusCode]=@StatusCode AND i.[DateClosed] IS NULL"
            ' The open date is cut to its yyyy-mm-dd part, so an issue opened at any time on a day
            ' matches a midnight @NoticeDate for that day.
            Case SelectionType.SubmitDate : DateCriteria = "AND COALESCE([_Exported861],0)=0 AND i.[GUIDStatusCode]=@StatusCode AND CAST(CONVERT(VARCHAR(10),i.[DateOpened],120) AS DATETIME)=@NoticeDate"
            Case SelectionType.ReSubmitByDate : DateCriteria = "AND CAST(CONVERT(VARCHAR(10),i.[DateClosed],120) AS DATETIME)=@SubmittedDate"
            Case SelectionType.ReSubmitByNumber : DateCriteria = "AND (i.[IssueID] BETWEEN @BeginNumber AND @EndNumber)"
        End Select
        Return SQLTEXT.FormatWith("C".DBQuote(False), DateCriteria, OrderBy)
    End Function

    Private Function NoticesRS(Box As MailBox) As ADODB.Recordset
        Try
            Dim rsNotices As New ADODB.Command
            With rsNotices
                Dim OrderBy As String = ""
                ' Only a resubmit by number sorts by IssueID first; every other mode sorts by open
                ' date.
                Select Case Box.SelectionMethod()
                    Case SelectionType.NotSubmitted : OrderBy = "i.[DateOpened]"
                    Case SelectionType.SubmitDate : OrderBy = "i.[DateOpened]"
                    Case SelectionType.ReSubmitByDate : OrderBy = "i.[DateOpened]"
                    Case SelectionType.ReSubmitByNumber : OrderBy = "i.[IssueID]"
                End Select
                .CommandText = NoticeSQL(Box.SelectionMethod(), OrderBy)
                .AppendParameter("@IssueType", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 3, m_IssueType, Nothing, Nothing)
                .AppendParameter("@GUIDPartner", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, m_Partner.GUIDPartnerAsString, Nothing, Nothing)
                ' The parameters appended here must match the placeholders that NoticeSQL put into
                ' the criteria for the same mode.
                Select Case Box.SelectionMethod()
                    Case SelectionType.NotSubmitted
                        .AppendParameter("@StatusCode", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 3, m_IssueStatusCodeBefore, Nothing, Nothing)
                    Case SelectionType.SubmitDate
                        .AppendParameter("@StatusCode", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 3, m_IssueStatusCodeBefore, Nothing, Nothing)
                        .AppendParameter("@NoticeDate", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, 0, m_Totals.Box.SelectionDate, Nothing, Nothing)
                    Case SelectionType.ReSubmitByDate
                        .AppendParameter("@SubmittedDate", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, 0, m_Totals.Box.ResubmitDate, Nothing, Nothing)
                    Case SelectionType.ReSubmitByNumber
                        ' Both bounds are upper-cased and compared as text with BETWEEN, so "a100"
                        ' becomes "A100" and the range includes both ends.
                        .AppendParameter("@BeginNumber", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 40, m_Totals.Box.ResubmitFrom.ToUpper(), Nothing, Nothing)
                        .AppendParameter("@EndNumber", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 40, m_Totals.Box.ResubmitTo.ToUpper(), Nothing, Nothing)
                End Select
                ' ToSQL is read only after every parameter is appended, and its result replaces
                ' the command text.
                .CommandText = .ToSQL
            End With
            ' The recordset is disconnected and read-only; the export only reads it and records
            ' each export through a separate command.
            Return m_Session.Connections.ReturnDisconnectedReadonlyRS(rsNotices)
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
