' Loads EDI trading-partner records with their transaction settings and options, works out mailbox
' folders, file masks and extensions by falling back from transaction to partner to the special
' system partner row, hands out serial numbers, and runs each mailbox through a processor chosen
' by transaction type and file format. Setting User opens an EDI session, makes sure the system
' row exists, and loads the partner dictionary keyed by PartnerID. Most instance methods then rely
' on that session and on m_Partners. During a mailbox run, m_Totals and m_Summaries are shared
' with the processors' events: FoundItem switches m_Totals to the current file's summary, and
' later LogInfo notes count against it. Shared helpers list matching files, restore or drop
' working copies, and move processed files into a History folder.
Imports System.Data.SqlClient
Imports ADODB
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.EDI
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.EDI
Public Class EDIShared

#Region "Public Fields"
    Public Const TITLE_EDIMANAGER As String = "EDI Manager"
    ''' <summary>
    ''' Only the length of this marker is used: EDIFile_MoveToHistory cuts that many characters off
    ''' the front of a file name whenever a non-empty prefix is passed.
    ''' </summary>
    Public Const NAMEPREFIX_COLLECTED As String = "--file:"
    Public Const NAMESUFFIX_INPROGRESS As String = ".inprogress"
    ''' <summary>
    ''' EDIFile_Cleanup looks for the working copy of a mailbox file under the file's own name with
    ''' this suffix appended.
    ''' </summary>
    Public Const NAMESUFFIX_WORKING As String = ".wrk"
    ''' <summary>
    ''' GUID for the system partner data row.
    ''' </summary>
    Public Const EDI_GUID_SYSTEMDATAROW As String = "{92DE5A66-EF96-4836-AF4E-0022146294CC}"
    Public Shared EDI_GUID_GUIDNCR As Guid = New Guid("40254588-4839-425B-BC94-D240238E8FBE")

    ''' <summary>
    ''' T-SQL snippet to retrieve the boolean value that determines whether a partner is in use, or not.
    ''' </summary>
    Public Const SQL_EDIPARTNER_HASTRANSACTIONS_SNIPPET As String = "[HasTransactions]=CASE WHEN EXISTS(SELECT * FROM tbCustomerInfo WHERE GUIDPartner=p.GUIDPartner) OR EXISTS(SELECT * FROM tbCustomerContract WHERE GUIDPartner=p.GUIDPartner) OR EXISTS(SELECT * FROM tbEDIOrdersEx WHERE GUIDPartner=p.GUIDPartner) OR EXISTS(SELECT * FROM tbShipment WHERE GUIDPartner=p.GUIDPartner) OR EXISTS(SELECT * FROM tbWarehouse WHERE GUIDPartner=p.GUIDPartner) THEN 1 ELSE 0 END"

#End Region

#Region "Private Fields"
    Private m_User As User
    Private m_Session As Session
    ''' <summary>
    ''' Keyed by whichever KeyField the last PartnerInfo call used (PartnerID, PartnerName or the
    ''' GUID text). Partner() looks up in this dictionary without checking which scheme built it.
    ''' </summary>
    Private m_Partners As Dictionary(Of String, EDIPartner)
    ''' <summary>
    ''' -1 means no count has been taken yet, and PartnersActive throws while it is negative.
    ''' PartnerInfo resets it to 0 and adds one for each loaded partner with transactions.
    ''' </summary>
    Private m_PartnerActiveCount As Integer = -1
    ''' <summary>
    ''' Holds the system row's key in the same scheme as m_Partners. It is set only when PartnerInfo
    ''' loads the system row, so Partner() can translate EDI_GUID_SYSTEMDATAROW into a dictionary
    ''' key.
    ''' </summary>
    Private m_PartnerSysID As String = ""
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves Session and User empty. Either must be assigned before any instance method that
    ''' queries the database.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(User As User)
        Me.User = User
    End Sub

#End Region

#Region "Public Properties"
    Public Property User As User
        Get
            Return m_User
        End Get
        Set(value As User)
            ' Setting Nothing only clears the user; the previous session and partner dictionary
            ' stay in place.
            m_User = value
            If m_User Is Nothing Then
            Else
                ' Initialize
                m_Session = m_User.OpenSession(ACCTivate.SessionInfo.MODULES.EDI)
                SystemDT()
                ' PartnerInfo already assigns m_Partners itself; this default load excludes the
                ' system row, so m_PartnerSysID is not set by it.
                m_Partners = PartnerInfo("PartnerID")
            End If
        End Set
    End Property
    Public Property Session As Session
        Get
            Return m_Session
        End Get
        Set(value As Session)
            ' Replaces only the connection used by later queries; partners and the system row are
            ' not reloaded.
            m_Session = value
        End Set
    End Property
#End Region

#Region "Allocate Serial Numbers"
    Public Shared Function GetNextSerialNumber(Session As Session, ID As String, Optional GUIDPartner As String = "") As Integer
        ' ICN counters live on the partner row; every other ID uses one row per ID in
        ' tbEDISerialNumber. For example, a partner with ICN NULL gets 1, and one at 41 gets 42.
        If ID.IsEqual("ICN") Then
            ' Special case, ICN serial number is stored in EDIPartner record
            Dim Value As Integer = 0
            Dim comm As New ADODB.Command
            With comm
                ' The compound assignment increments the column and copies the new value into the
                ' output parameter within one UPDATE. The ADODB placeholders are positional, so
                ' the output parameter must be appended before the GUID.
                .CommandText = "UPDATE [dbo].[tbEDIPartner] SET ?=[ICN]=COALESCE([ICN],0)+1 WHERE [GUIDPartner]=?"
                .AppendParameter("@ICN", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)
                .AppendParameter("@GUIDPartner", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDPartner.IfEmpty("{00000000-0000-0000-0000-000000000000}"))
                .ActiveConnection = Session.Connections.ConnectionADODB
                .Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                ' When no partner row matches, nothing is updated and the output stays null, so 1
                ' is returned without being stored.
                If IsDBNull(.Parameters("@ICN").Value) Then
                    Value = 1
                Else
                    Value = CInt2(.Parameters("@ICN").Value)
                End If
            End With
            ' The caller never receives 0 from this branch.
            If Value = 0 Then Value = 1
            Return Value
        Else
            ' Get next number from tbEDISerialNumber
            Dim Value As Integer
            ' Try to update an existing number first.
            Using comm As SqlCommand = SQLCommand_CreateWithParameters("UPDATE tbEDISerialNumber SET @SerialNumber=Number=Number+1 WHERE ID=@ID",
                                                                       New SqlParameter() {
                                                                       New SqlParameter("@SerialNumber", SqlDbType.Int, 4, ParameterDirection.Output, True, 0, 0, "SerialNumber", DataRowVersion.Current, Nothing),
                                                                       New SqlParameter("@ID", ID)}, False)
                ' Uses the same increment-and-read pattern. When no row has this ID, the UPDATE
                ' touches nothing, the output stays null, and control falls through to the insert
                ' below.
                Session.Connections.ExecuteADODotNetCommand(comm)
                If Not IsDBNull(comm.Parameters("@SerialNumber").Value) Then
                    Return CInt2(comm.Parameters("@SerialNumber").Value)
                End If
            End Using
            ' Did not update an existing serial number record, so create one.
            Value = 1
            ' The first use of an ID seeds its row with 1 and returns 1; the next call's UPDATE
            ' then returns 2.
            Using comm As SqlCommand = SQLCommand_CreateWithParameters("INSERT INTO tbEDISerialNumber (ID,Number) VALUES(@ID,@SeedNumber)",
                                                                       New SqlParameter() {
                                                                       New SqlParameter("@ID", ID),
                                                                       New SqlParameter("@SeedNumber", Value)}, False)
                Session.Connections.ExecuteADODotNetCommand(comm)
            End Using
            Return Value
        End If
    End Function

#End Region

#Region "File and Mailbox Helpers"
    Public Shared Function File_ExpandMask(Session As Session, ByVal Box As MailBox) As String
        ' Builds the name from the mailbox's own path, mask and extension.
        Return File_ExpandMask(Session, Box.MailBoxPath, Box.MailBoxFileMask, Box.MailBoxFileExt)
    End Function
    Public Shared Function File_ExpandMask(Session As Session, ByVal PathName As String, ByVal FileName As String, ByVal ExtName As String) As String
        ' Leading dots are stripped from ExtName, so ".txt" and "txt" both give one dot. For
        ' example ("C:\out","ORD_%TIMESTAMP%","txt") gives C:\out\ORD_ followed by the 14-digit
        ' local time and ".txt".
        Return IO.Path.Combine(PathName, File_ExpandMask(Session, FileName) & "." & ExtName.TrimStart("."c))
    End Function
    Public Shared Function File_ExpandMask(Session As Session, ByVal FileName As String) As String
        ' The timestamp has one-second resolution, so two names built within the same second from
        ' the same mask are equal unless %FILESTAMP% is also used.
        Dim sFileName = FileName.ReplaceThis("%TIMESTAMP%", Now.ToString("yyyyMMddHHmmss"))
        If sFileName.ContainsThis("%FILESTAMP%", True) Then
            ' A serial number is drawn only when the token is present. The format pads to eight
            ' digits, so 42 becomes "00000042", the same width Mailbox_ExpandMask uses.
            Return sFileName.ReplaceThis("%FILESTAMP%", GetNextSerialNumber(Session, "FILESTAMP").ToString("0000000#"))
        Else
            Return sFileName
        End If
    End Function
    Public Shared Function File_ReadCharacters(FileName As String, Optional NumCharacters As Integer = 6) As String
        ' The array is declared with upper bound NumCharacters, so it holds NumCharacters+1
        ' characters. Read fills at most NumCharacters, and unfilled slots stay Chr(0), so the
        ' result always has NumCharacters+1 characters (7 with the default).
        Dim ca() As Char = New Char(NumCharacters) {}
        Dim f As New System.IO.StreamReader(FileName, System.Text.Encoding.UTF8)
        Try
            f.Read(ca, 0, NumCharacters)
        Finally
            ' The reader is closed in Finally so the file handle is released even when Read
            ' throws.
            f.Close()
        End Try
        Return New String(ca)
    End Function
    ''' <summary>
    ''' Counts lines by reading each one. A last line without a trailing newline still counts, and
    ''' an empty file gives 0.
    ''' </summary>
    Public Shared Function File_CountLines(FileName As String) As Integer
        Dim n As Integer = 0
        Dim f As New System.IO.StreamReader(FileName, System.Text.Encoding.UTF8)
        Try
            ' Read to the end of the file to count all lines.
            Do While f.EndOfStream.IsFalse
                n += 1
                ' ReadLine advances past one line; its text is discarded.
                f.ReadLine()
            Loop
        Finally
            f.Close()
        End Try
        Return n
    End Function
#End Region

#Region "FTPEnabled"
    ''' <summary>
    ''' Returns True if the Partner and System records are enabled and required data is present.
    ''' </summary>
    Public Function FTPEnabled(PartnerID As String, Optional sys As EDIPartner = Nothing) As Boolean
        ' Partner returns Nothing for an ID not in m_Partners.
        Return FTPEnabled(Partner(PartnerID), sys)
    End Function

    ''' <summary>
    ''' Returns True if the Partner and System records are enabled and required data is present.
    ''' </summary>
    Public Function FTPEnabled(Partner As EDIPartner, Optional sys As EDIPartner = Nothing) As Boolean
        ' PartnerRecord_System runs SystemDT, a database query, on every call. Callers that check
        ' many partners can build it once and pass it as sys.
        If sys Is Nothing Then sys = PartnerRecord_System()
        ' FTP counts as on only when both the system record and the partner have it enabled.
        Return (sys.FTPEnabled AndAlso Partner.FTPEnabled)
    End Function
    Public Function FTPUser(PartnerID As String, Optional sys As EDIPartner = Nothing) As String
        Return FTPUser(Partner(PartnerID), sys)
    End Function
    Public Function FTPUser(Partner As EDIPartner, Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        ' The partner's own value wins, and the system record's value is used only when the
        ' partner's is empty. The password and the in and out paths below follow the same rule.
        Return Partner.FTPUser.IfEmpty(sys.FTPUser)
    End Function
    Public Function FTPPass(PartnerID As String, Optional sys As EDIPartner = Nothing) As String
        Return FTPPass(Partner(PartnerID), sys)
    End Function
    Public Function FTPPass(Partner As EDIPartner, Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        Return Partner.FTPPassword.IfEmpty(sys.FTPPassword)
    End Function
    Public Function FTPPathIn(PartnerID As String, Optional sys As EDIPartner = Nothing) As String
        Return FTPPathIn(Partner(PartnerID), sys)
    End Function
    Public Function FTPPathIn(Partner As EDIPartner, Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        ' The in path comes from FTPServerIn. Process_FTPUpload sends files to it, while
        ' ProcessMailBox fetches incoming files from the out path.
        Return Partner.FTPServerIn.IfEmpty(sys.FTPServerIn)
    End Function
    Public Function FTPPathOut(PartnerID As String, Optional sys As EDIPartner = Nothing) As String
        Return FTPPathOut(Partner(PartnerID), sys)
    End Function
    Public Function FTPPathOut(Partner As EDIPartner, Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        Return Partner.FTPServerOut.IfEmpty(sys.FTPServerOut)
    End Function
#End Region

#Region "Mailbox"
    ''' <summary>
    ''' Retrieves and populates a dictionary of Mailbox records for all incoming or outgoing transaction types for all active partners.
    ''' </summary>
    Public Shared Function MailBoxList(User As ACCTivate.User, Optional TransactionID As String = "") As Dictionary(Of String, MailBox)
        ' Builds the IN(...) list of incoming transaction IDs. The query below uses it three times
        ' to choose the in-side or out-side mailbox settings.
        Dim sInTransactionIDs As String = DBQuote(String.Join("','", ACCTivate.EDI.TransactionType.IncomingTypes))
        ' For each enabled partner transaction: path = the transaction's path, else the partner's
        ' path for its direction, else the system row's (g). %SYSTEMINPATH% and %SYSTEMOUTPATH%
        ' become the system paths, or '<in>' and '<out>' when those are null. Masks fall back the
        ' same way (incoming ends at '*'), then get %PARTNERID% and %TRANSACTIONID% filled in.
        ' Extensions end at '*' for incoming and 'txt' for outgoing. Only customer partners with
        ' customer types and warehouse partners with warehouse types are returned.
        Dim sSQL As String = "SELECT p.[PartnerID],t.[TransactionID],t.[GUIDPartnerTransaction]" _
            & ",[MailBoxPath]=REPLACE(REPLACE(COALESCE(NULLIF(t.[MailBoxPath],''),CASE WHEN t.[TransactionID] IN(" & sInTransactionIDs & ") THEN COALESCE(NULLIF(p.[MailBoxInPath],''), NULLIF(g.[MailBoxInPath],'')) ELSE COALESCE(NULLIF(p.[MailBoxOutPath],''),NULLIF(g.[MailBoxOutPath],'')) END,''),'%SYSTEMINPATH%',COALESCE(g.[MailBoxInPath],'<in>')),'%SYSTEMOUTPATH%',COALESCE(g.[MailBoxOutPath],'<out>'))" _
            & ",[MailBoxFileMask]=REPLACE(REPLACE(COALESCE(NULLIF(t.[MailBoxFileMask],''),CASE WHEN t.[TransactionID] IN(" & sInTransactionIDs & ") THEN COALESCE(NULLIF(p.[MailBoxInFileMask],''), NULLIF(g.[MailBoxInFileMask], ''),'*') ELSE COALESCE(NULLIF(p.[MailBoxOutFileMask],''),NULLIF(g.[MailBoxOutFileMask],'')) END,''),'%PARTNERID%',p.[PartnerID]),'%TRANSACTIONID%',t.[TransactionID])" _
            & ",[MailBoxFileExt]=COALESCE(NULLIF(t.[MailBoxFileExt],''),CASE WHEN t.[TransactionID] IN(" & sInTransactionIDs & ") THEN COALESCE(NULLIF(p.[MailBoxInFileExt],''), NULLIF(g.[MailBoxInFileExt], ''),'*') ELSE COALESCE(NULLIF(p.[MailBoxOutFileExt],''),NULLIF(g.[MailBoxOutFileExt],''),'txt') END,'')" _
            & ",[FileFormat]=CASE WHEN COALESCE(o.[OptionValue],'False')='True' THEN 'NCR' ELSE 'TAB' END" _
            & " FROM [tbEDIPartnerTransaction] t LEFT JOIN(SELECT [GUIDPartner],[PartnerID],[OurID],[MailBoxInPath],[MailBoxInFileMask],[MailBoxInFileExt],[MailBoxOutPath],[MailBoxOutFileMask],[MailBoxOutFileExt] FROM [tbEDIPartner] WHERE [GUIDPartner]='{92DE5A66-EF96-4836-AF4E-0022146294CC}') g ON g.[GUIDPartner]='{92DE5A66-EF96-4836-AF4E-0022146294CC}' LEFT JOIN [tbEDIPartner] p ON p.[GUIDPartner]=t.[GUIDPartner] LEFT JOIN [tbEDIPartnerOption] o ON o.[GUIDPartner]=p.[GUIDPartner] AND o.[OptionLabel]='NCR' WHERE 1=1 AND t.[Enabled]=1" _
            & " AND((p.[PartnerType]=" & DBQuote("C") & ") AND (t.[TransactionID] IN(" & DBQuote(String.Join("','", ACCTivate.EDI.TransactionType.CustomerTypes)) & ")) OR (p.[PartnerType]=" & DBQuote("W") & ") AND (t.[TransactionID] IN(" & DBQuote(String.Join("','", ACCTivate.EDI.TransactionType.WarehouseTypes)) & ")))" _
            & If(TransactionID.IsEmpty, "", " AND t.[TransactionID]=" & DBQuote(TransactionID)) _
            & " ORDER BY p.[PartnerID],t.[TransactionID]"
        Dim m As New Dictionary(Of String, MailBox)
        Dim dt As DataTable
        ' The method is Shared, so it opens its own session from User and disposes it when the
        ' loop ends.
        Using s As Session = User.OpenSession(ACCTivate.SessionInfo.MODULES.EDI)
            dt = s.Connections.ReturnDataSet(sSQL, "BoxList", True).Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim box As New MailBox(dr.AsString("PartnerID"), dr.AsString("FileFormat"), dr.AsString("TransactionID"), dr.AsString("MailBoxPath"), dr.AsString("MailBoxFileMask"), dr.AsString("MailBoxFileExt"))
                ' The key is PartnerID and TransactionID joined with no separator. Rows arrive
                ' sorted by both, so the first row for a key is kept, and each later duplicate
                ' raises a modal warning and is dropped.
                Dim key As String = box.PartnerID & box.TransactionID
                If m.ContainsKey(key) Then
                    MessageBox.Show("Skipping mailbox entry for {0} TransactionID {1}, an entry for that item already exists.{2}{3}".FormatWith(box.PartnerID.QuotedText(), box.TransactionID.QuotedText(), Environment.NewLine, box.MailBoxFileMask), TITLE_EDIMANAGER, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    m.Add(key, box)
                End If
            Next
        End Using
        Return m
    End Function

    Public Function Mailbox_ExpandExt(Transaction As EDITransaction, Partner As EDIPartner, Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        ' Even for outgoing transactions, the fallback reads the partner's and system's in-side
        ' extension. Only the last default depends on direction: '*' for incoming, 'txt'
        ' otherwise.
        Return Transaction.MailBoxFileExt.IfEmpty(Partner.MailBoxInFileExt).IfEmpty(sys.MailBoxInFileExt).IfEmpty(If(Transaction.Incoming, "*", "txt"))
    End Function
    ''' <summary>
    ''' Builds a search pattern. For example, path "%SYSTEMINPATH%\acme" with system in path
    ''' "c:\edi\in", mask "ACME_*" and no extension gives "c:\edi\in\acme\ACME_*.*".
    ''' </summary>
    Public Function Mailbox_ExpandIn(Path As String, Mask As String, Ext As String, PartnerID As String, Optional TransactionID As String = "000", Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        ' An empty path, after token expansion, falls back to the system in path.
        Path = Mailbox_ExpandPath(Path, sys).IfEmpty(sys.MailBoxInPath)
        ' No stamp is passed, so a %FILESTAMP% in an input mask draws a new serial number.
        Mask = Mailbox_ExpandMask(Mask, PartnerID, TransactionID, "")
        Return IO.Path.Combine(Path, Mask) & "." & Ext.IfEmpty("*")
    End Function
    Public Function Mailbox_ExpandMask(Box As MailBox) As String
        ' The mask is passed as empty, so it is taken from partner or system settings by direction
        ' rather than from Box.MailBoxFileMask.
        Return Mailbox_ExpandMask("", Box.PartnerID, Box.TransactionID)
    End Function
    Public Function Mailbox_ExpandMask(Transaction As EDITransaction, Partner As EDIPartner, Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        ' TransactionID is not passed, so the callee's default "000" fills %TRANSACTIONID%.
        Return Mailbox_ExpandMask(Transaction.MailBoxFileMask.IfEmpty(Partner.MailBoxInFileMask).IfEmpty(sys.MailBoxInFileMask), Partner.PartnerID)
    End Function
    Public Function Mailbox_ExpandMask(FileMask As String, PartnerID As String, Optional TransactionID As String = "000", Optional FileStamp As String = "") As String
        ' A serial number is drawn only when the caller gave no stamp and the mask names the
        ' token. It uses the instance session, so Session must be set.
        If FileStamp.IsEmpty AndAlso FileMask.ContainsThis("%FILESTAMP%", True) Then
            FileStamp = FileStamp.IfEmpty(GetNextSerialNumber(m_Session, "FILESTAMP").ToString("00000000"))
        End If
        ' Direction decides which partner or system mask fills an empty mask. An ID in neither
        ' list leaves the mask empty, and it ends up as "*".
        If TransactionID.IsIn(ACCTivate.EDI.TransactionType.IncomingTypes) Then
            FileMask = FileMask.IfEmpty(Partner(PartnerID).MailBoxInFileMask.IfEmpty(PartnerRecord_System().MailBoxInFileMask))
        ElseIf TransactionID.IsIn(ACCTivate.EDI.TransactionType.OutgoingTypes) Then
            FileMask = FileMask.IfEmpty(Partner(PartnerID).MailBoxOutFileMask.IfEmpty(PartnerRecord_System().MailBoxOutFileMask))
        End If
        ' Tokens are replaced in this order. For example, mask
        ' "%TRANSACTIONID%_%BRANCHID%_%FILESTAMP%" with stamp "00000042" gives "856__00000042" for
        ' 856 but "940_%BRANCHID%_00000042" for 940, because only 940 keeps the branch token. An
        ' empty result becomes "*".
        Return FileMask.
            ReplaceThis("%PARTNERID%", PartnerID.Trim.UnWrap()).
            ReplaceThis("%TRANSACTIONID%", TransactionID).
            ReplaceThis("%BRANCHID%", If(TransactionID.IsEqual("940"), "%BRANCHID%", "")).
            ReplaceThis("%TIMESTAMP%", Now.ToString("yyyyMMddHHmmss")).
            ReplaceThis("%FILESTAMP%", FileStamp).
            IfEmpty("*")
    End Function
    ''' <summary>
    ''' A caller can pass FileStamp so that several names built for one batch share one serial
    ''' number.
    ''' </summary>
    Public Function Mailbox_ExpandOut(Path As String, Mask As String, Ext As String, PartnerID As String, Optional TransactionID As String = "000", Optional FileStamp As String = "", Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        Path = Mailbox_ExpandPath(Path, sys).IfEmpty(sys.MailBoxOutPath)
        Mask = Mailbox_ExpandMask(Mask, PartnerID, TransactionID, FileStamp)
        ' An output file needs a concrete name, so a wildcard or empty mask is replaced with the
        ' current time as a sortable string.
        If Mask.IsIn("*", "") Then
            Mask = Now.AsSortableString()
        End If
        ' The extension falls back to the system out extension, then to "txt".
        Return IO.Path.Combine(Path, Mask) & "." & Ext.IfEmpty(sys.MailBoxOutFileExt).IfEmpty("txt")
    End Function
    ''' <summary>
    ''' Path is ByRef, so the caller's variable is rewritten too. Only the first token found is
    ''' handled, and a path with neither token is returned unchanged.
    ''' </summary>
    Public Function Mailbox_ExpandPath(ByRef Path As String, Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        If Path.ContainsThis("%SYSTEMINPATH%", True) Then
            Path = Path.ReplaceThis("%SYSTEMINPATH%", "")
            ' Leading backslashes must be trimmed, because IO.Path.Combine returns the second
            ' argument alone when it is rooted, which would drop the system path. For example,
            ' "%SYSTEMINPATH%\acme\" with "c:\edi\in\" gives "c:\edi\in\acme".
            Path = IO.Path.Combine(sys.MailBoxInPath.TrimEnd("\"c), Path.TrimStart("\"c).TrimEnd("\"c))
        ElseIf Path.ContainsThis("%SYSTEMOUTPATH%", True) Then
            Path = Path.ReplaceThis("%SYSTEMOUTPATH%", "")
            ' Only the leading backslash is trimmed here, so "%SYSTEMOUTPATH%\acme\" with "d:\out"
            ' gives "d:\out\acme\".
            Path = IO.Path.Combine(sys.MailBoxOutPath, Path.TrimStart("\"c))
        End If
        Return Path
    End Function
#End Region

#Region "Options"
    Private Function Options_ToHashTable(Session As ACCTivate.Session, OptionType As String, GUID As Guid, Optional IsNCR As Boolean = False, Optional ReverseSort As Boolean = False) As Hashtable
        ' Keys are case-insensitive, so option lookups do not depend on how labels are cased in
        ' the database.
        Dim ht As Hashtable = System.Collections.Specialized.CollectionsUtil.CreateCaseInsensitiveHashtable()
        Try
            Dim sSQL As String = ""
            ' Partner options leave out two shipping labels. Transaction options leave out the
            ' OrderType labels unless the partner uses the NCR format.
            If OptionType.IsIn("Options", "Partner") Then
                sSQL = "SELECT [OptionLabel],[OptionValue] FROM [tbEDIPartnerOption] WHERE [GUIDPartner]=" & GUID.AsString().DBQuote() & " AND [OptionLabel] NOT IN('DefaultCarrier','ShipmentMethodOfPayment')"
            Else
                sSQL = "SELECT * FROM [tbEDIPartnerTransactionOption] WHERE [GUIDPartnerTransaction]={0}{1} ORDER BY [OptionLabel]{2}"
                sSQL = sSQL.FormatWith(GUID.AsString().DBQuote(), If(IsNCR, "", " AND [OptionLabel] NOT IN('OrderType','OrderTypeWhenError')"), If(ReverseSort, " DESC", ""))
            End If
            Dim rs As ADODB.Recordset = Nothing
            Try
                rs = Session.Connections.ReturnRS_FwdRO(sSQL)
                Do While Not rs.EOF
                    Dim key As String = rs.Fields("OptionLabel").AsString()
                    ' Only the first row per label is kept. ReverseSort (used for 861) therefore
                    ' changes which row wins when labels repeat.
                    If ht.ContainsKey(key).IsFalse Then
                        ht.Add(key, rs.Fields("OptionValue").AsString())
                    End If
                    rs.MoveNext()
                Loop
            Finally
                ' Releasing the recordset in Finally frees it even when reading a field throws.
                ResetRS(rs)
            End Try
        Catch ex As Exception
            Throw
        End Try
        Return ht
    End Function
#End Region

#Region "Partners"
    Public Function Partner(KeyField As String) As EDIPartner
        ' Load partner records if it has not been done already.
        If m_Partners Is Nothing Then m_Partners = PartnerInfo(KeyField)
        ' The system row's GUID is translated to its key in the current scheme. This only finds it
        ' after a load that included the system row.
        If KeyField.IsEqual(EDI_GUID_SYSTEMDATAROW) Then KeyField = m_PartnerSysID
        If m_Partners.ContainsKey(KeyField) Then
            ' Return desired partner record
            Return m_Partners(KeyField)
        End If
        ' An unknown key returns Nothing rather than throwing.
        Return Nothing
    End Function
    Public Function Partner_ExpandFTPServiceProvider(Partner As ACCTivate.EDI.EDIPartner, Optional sys As EDIPartner = Nothing) As String
        If sys Is Nothing Then sys = PartnerRecord_System()
        Return Partner.FTPServiceProvider.IfEmpty(sys.FTPServiceProvider)
    End Function
    Public Sub Partners_RefreshList(KeyField As String)
        ' The reload includes the system row, so m_PartnerSysID is set and
        ' Partner(EDI_GUID_SYSTEMDATAROW) resolves afterwards.
        m_Partners = PartnerInfo(KeyField, True)
    End Sub
    Public Function PartnersActive(Optional DoQuery As Boolean = False) As Integer
        ' With DoQuery, the count comes fresh from the database through a newly opened session
        ' rather than m_Session, and it leaves out the system row.
        If DoQuery Then
            ' Find out how many active partner records there are with transactions.
            m_PartnerActiveCount = CInt2(m_User.Application.RunSQLReturnScalar(m_User.OpenSession(ACCTivate.SessionInfo.MODULES.EDI).Connections.ConnectionADODB,
"WITH Partner_CTE([PartnerID],[HasTransactions]) AS(SELECT p.[PartnerID]," & SQL_EDIPARTNER_HASTRANSACTIONS_SNIPPET & " FROM [dbo].[tbEDIPartner] p WHERE COALESCE(p.[GUIDPartner],'')<>'{92DE5A66-EF96-4836-AF4E-0022146294CC}') SELECT COUNT([PartnerID]) FROM Partner_CTE WHERE [HasTransactions]=1;"))
        End If
        ' Without DoQuery, the count from the last PartnerInfo is returned, and it must have run
        ' at least once.
        If m_PartnerActiveCount < 0 Then
            Throw New ACCTivateException("PartnerActiveCount has not been initialized, EDI.PartnerInfo must be called first.")
        End If
        Return m_PartnerActiveCount
    End Function
    Public Function PartnersAllowed() As Integer
        Return Session.Application.License.EDIPartnerCount
    End Function
    Public Function PartnersAvailable(Optional DoQuery As Boolean = False) As Integer
        ' The result goes negative when more partners are in use than the license allows. For
        ' example, 10 allowed and 12 active gives -2.
        Return PartnersAllowed() - PartnersActive(DoQuery)
    End Function
    Public Function PartnerDT(Optional MustHaveCustomerOrWarehouse As Boolean = False, Optional IncludeSystemRow As Boolean = False) As DataTable
        ' COALESCE keeps partners with a null GUID: NOT (NULL = x) is unknown in SQL and would
        ' otherwise drop them. Rows are ordered by PartnerName.
        Dim sSQL As String = "SELECT p.*," & SQL_EDIPARTNER_HASTRANSACTIONS_SNIPPET & " FROM [dbo].[tbEDIPartner] p" _
            & " WHERE 1=1" _
            & If(Not MustHaveCustomerOrWarehouse, "", " AND(EXISTS(SELECT * FROM [dbo].[tbCustomerInfo] WHERE [GUIDPartner]=p.[GUIDPartner]) OR EXISTS(SELECT * FROM [dbo].[tbWarehouse] WHERE [GUIDPartner]=p.[GUIDPartner]))") _
            & If(IncludeSystemRow, "", " AND NOT COALESCE(p.[GUIDPartner],'')=" & EDI_GUID_SYSTEMDATAROW.DBQuote()) _
            & " ORDER BY p.[PartnerName]"
        Try
            Return Session.Connections.ReturnDataSet(sSQL, "EDIPartner", True).Tables(0)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function PartnerInfo(KeyField As String, Optional IncludeSystemRow As Boolean = False, Optional ActiveOnly As Boolean = False, Optional MustHaveCustomerOrWarehouse As Boolean = False) As Dictionary(Of String, EDIPartner)
        Dim m As New Dictionary(Of String, EDIPartner)
        ' The count restarts here and is rebuilt from the rows loaded below, so it reflects only
        ' this call's rows.
        m_PartnerActiveCount = 0
        Using dt = PartnerDT(False, IncludeSystemRow)
            If dt.HasRows Then
                For Each drPartner As tbEDIPartnerDataRow In tbEDIPartnerDataRow.CollectionFromTable(dt)
                    Dim p As New EDIPartner(drPartner)
                    ' HasTransactions comes from the snippet column. A value that cannot be read
                    ' as a boolean counts as False.
                    p.HasTransactions = CBoolean(CStr2(drPartner("HasTransactions")), False)
                    ' Count partner records that have transactions, for use by the license check.
                    m_PartnerActiveCount += If(p.HasTransactions, 1, 0)
                    p.Options = Options_ToHashTable(m_Session, "Partner", p.PartnerGUID)
                    Dim sysTeamOneID As String = "NCR"
                    ' Partners flagged as TeamOne are forced to the NCR format, which below also
                    ' lets the OrderType options through for their transactions.
                    If p.IsTeamOne AndAlso p.FileFormat.IsNotEqual(sysTeamOneID) Then
                        p.FileFormat = sysTeamOneID
                    End If
                    ' Transactions arrive sorted by TransactionID. Each is loaded with its
                    ' options, and 861 reads its option labels in descending order.
                    Using dtTransaction As DataTable = PartnerTransactionDT(p.PartnerGUID)
                        For Each drTransaction As tbEDIPartnerTransactionDataRow In tbEDIPartnerTransactionDataRow.CollectionFromTable(dtTransaction)
                            Dim t As New EDITransaction(drTransaction)
                            Dim isNCR As Boolean = p.FileFormat.IsEqual("NCR")
                            t.Options = Options_ToHashTable(m_Session, "Transaction", t.GUIDPartnerTransaction, isNCR, t.TransactionID.IsEqual("861"))
                            Dim key As String = t.TransactionID
                            If m.ContainsKey(key).IsFalse Then p.TransactionInfo.Add(key, t)
                        Next
                    End Using
                    If KeyField.IsEqual("PartnerName") Then
                        m.Add(p.PartnerName, p)
                    ElseIf KeyField.IsEqual("PartnerID") Then
                        ' A second partner with an existing PartnerID is keyed and relabelled as
                        ' "~" plus the ID, cut to 15 characters (for example "ACME" becomes
                        ' "~ACME"). With PartnerName keys, Dictionary.Add raises ArgumentException
                        ' when two partners share a name.
                        If m.Keys.Contains(p.PartnerID) Then
                            Dim fix As String = "~{0}".FormatWith(p.PartnerID).VBLeft(15)
                            MessageBox.Show("A partner with the id {0} already exists.{1}{1}Temporarily changing it to {2}.{1}{1}Transactions for this duplicate partner cannot be processed until the PartnerID is changed.".FormatWith(p.PartnerID.QuotedText(), vbNewLine, fix.QuotedText), TITLE_EDIMANAGER, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            p.PartnerID = fix
                        End If
                        m.Add(p.PartnerID, p)
                    Else
                        m.Add(p.GUIDPartnerAsString, p)
                    End If
                    ' The system row's key is recorded in the same scheme as the dictionary, for
                    ' Partner() to translate.
                    If p.IsSystemPartner Then
                        If KeyField.IsEqual("PartnerName") Then
                            m_PartnerSysID = p.PartnerName
                        ElseIf KeyField.IsEqual("PartnerID") Then
                            m_PartnerSysID = p.PartnerID
                        Else
                            m_PartnerSysID = p.GUIDPartnerAsString
                        End If
                    End If
                Next
            End If
        End Using
        ' Any call, whatever its KeyField, replaces the dictionary Partner() searches.
        m_Partners = m
        Return m
    End Function
    Public Function PartnerRecord_System() As EDIPartner
        ' Builds a new object from SystemDT on every call. Nothing is cached, and each call
        ' queries the database.
        Return New EDIPartner(tbEDIPartnerDataRow.FromDataRow(SystemDT().Rows(0)))
    End Function
    Public Function PartnerTransactionDT(PartnerGUID As System.Guid, Optional ActiveOnly As Boolean = False) As DataTable
        ' ActiveOnly limits the result to enabled transactions; rows are ordered by TransactionID.
        Dim sSQL As String = "SELECT * FROM [tbEDIPartnerTransaction] WHERE [GUIDPartner]=" & PartnerGUID.AsString().DBQuote() & If(ActiveOnly, " AND [Enabled]=1", "") & " ORDER BY [TransactionID]"
        Return Session.Connections.ReturnDataSet(sSQL, "EDITransaction", True).Tables(0)
    End Function

#End Region

#Region "System Record"
    Public Function SystemDT() As DataTable
        Try
            ' The constant HasTransactions column gives the system row the same columns as
            ' PartnerDT rows, which PartnerInfo and tbEDIPartnerDataRow read.
            Dim sSQL As String = "SELECT *,[HasTransactions]=0 FROM [dbo].[tbEDIPartner]" & " WHERE [GUIDPartner]='{0}'".FormatWith(EDI_GUID_SYSTEMDATAROW)
            Dim dt = Session.Connections.ReturnDataSet(sSQL, "EDISystem", True).Tables(0)

            If dt.HasRows Then
                Return dt
            End If
            ' A database without a system row gets one created on first read.
            Return SystemRecord_Create()
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function SystemRecord_Create() As DataTable
        Try
            ' Create new sys record from "Demo" partner template.
            ' Trim databound and boolean fields because some of them are CHAR.
            ' Set the default PartnerType to Customer.
            Session.Connections.ExecuteADODotNetCommand("INSERT [tbEDIPartner]([GUIDPartner],[OurIDQualifier],[OurID],[PartnerIDQualifier],[PartnerID],[Usage],[PartnerName],[PartnerVendorID],[ICN],[ConsolidateShipments],[PartnerType],[MailBoxInPath],[MailBoxInFileMask],[MailBoxInFileExt],[MailBoxOutPath],[MailBoxOutFileMask],[MailBoxOutFileExt]) SELECT '{92DE5A66-EF96-4836-AF4E-0022146294CC}','ZZ','Demo','ZZ','<system>','P','<systemdefaults>','Demo',NULL,0,'C','c:\',NULL,NULL,'c:\','%PARTNERID%_%TRANSACTIONID%_%FILESTAMP%_%TIMESTAMP%','txt'")
            ' These trims and the PartnerType update below run over every partner and transaction
            ' row, not only the new system row.
            Session.Connections.ExecuteADODotNetCommand("UPDATE [tbEDIPartner] SET [OurIDQualifier]=RTRIM([OurIDQualifier]),[OurID]=RTRIM([OurID]),[PartnerIDQualifier]=RTRIM([PartnerIDQualifier]),[PartnerID]=RTRIM([PartnerID]),[Usage]=RTRIM([Usage])")
            Session.Connections.ExecuteADODotNetCommand("UPDATE [tbEDIPartnerTransaction] SET [TransactionID]=RTRIM([TransactionID]),[UsageIndicator]=RTRIM([UsageIndicator]),[MenuName]=RTRIM([MenuName])")
            ' Every partner with an empty PartnerType becomes 'W' when a warehouse references it,
            ' otherwise 'C'.
            Session.Connections.ExecuteADODotNetCommand("UPDATE [tbEDIPartner] SET [PartnerType]=CASE WHEN EXISTS(SELECT [GUIDPartner] FROM [tbWarehouse] WHERE [GUIDPartner]=p.[GUIDPartner]) THEN 'W' ELSE 'C' END FROM [tbEDIPartner] p WHERE COALESCE([PartnerType],'')=''")
            ' Re-reads the row so the caller gets the same table shape SystemDT returns.
            Dim dt = SystemDT()
            If dt.HasRows Then
                Return dt
            End If
            Throw New ACCTivateException("EDI <system> record not found.  Could not create new.")
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Process Mailboxes"
    ''' <summary>
    ''' Run state shared with the processors' event handlers. It is reset by each ProcessMailBox, so
    ''' one instance runs one mailbox at a time.
    ''' </summary>
    Private m_Totals As Summary
    Private m_Summaries As List(Of Summary)

    ''' <summary>
    ''' Runs the enabled mailboxes of the active partners, or those of one transaction type, and
    ''' returns a summary for each mailbox and each file found in it.
    ''' </summary>
    Public Function ProcessMailBoxes(Optional TransactionID As String = "", Optional WriteToDatabase As Boolean = True) As List(Of Summary)
        ' MailBoxList opens its own session. Boxes run in turn, and their summaries are
        ' concatenated in order.
        Dim Summaries As New List(Of Summary)
        For Each Box As MailBox In MailBoxList(m_User, TransactionID).Values
            Summaries.AddRange(ProcessMailBox(Box, WriteToDatabase))
        Next
        Return Summaries
    End Function

    ''' <summary>
    ''' Runs one mailbox through the processor of its transaction and file format. Where the
    ''' partner has FTP, incoming files are first fetched from its server, and files written are
    ''' sent to it. Format variants with no processor give only the mailbox's summary.
    ''' </summary>
    Public Function ProcessMailBox(Box As MailBox, Optional WriteToDatabase As Boolean = True) As List(Of Summary)
        ' The first summary stands for the mailbox itself and receives notes until a processor
        ' reports a file.
        m_Totals = New Summary(Box, "", TransactionTypeName.Item(Box.TransactionID), WriteToDatabase)
        m_Summaries = New List(Of Summary) From {m_Totals}
        Try
            ' FTP retrieval runs only for incoming types, only when writing to the database, and
            ' only when both the system and partner FTP flags are on. Each message it returns is
            ' logged as information.
            If Box.TransactionID.IsIn(TransactionType.IncomingTypes) AndAlso WriteToDatabase AndAlso FTPEnabled(Box.PartnerID) Then
                For Each Message As String In FTPClient(Box.PartnerID).RetrieveFiles(Box.MailBoxPath, FTPPathOut(Box.PartnerID), "", True)
                    Process_LogInfo(Message, DataExchange.Log.EntryType.InformationNote)
                Next
            End If
            ' FileFormat from MailBoxList is either 'NCR' or 'TAB'.
            Dim NCR As Boolean = (Box.FileFormat = "NCR")
            Dim Processor As Object = Nothing
            ' 810 has only an NCR processor, so a TAB 810 mailbox yields just its own summary.
            ' Processor is typed Object, so its ProcessMailBox call is late-bound.
            Select Case Box.TransactionID
                Case TransactionType.EDI850 : Processor = If(NCR, Join(New CustOrders_NCR(m_User, Me)), Join(New CustOrders_TabDelimited(m_User, Me)))
                Case TransactionType.EDI855 : Processor = If(NCR, Join(New CustOrderAck_NCR(m_User, Me)), Join(New CustOrderAck_TabDelimited(m_User, Me)))
                Case TransactionType.EDI856 : Processor = If(NCR, Join(New CustShipNotice_NCR(m_User, Me)), Join(New CustShipNotice_TabDelimited(m_User, Me)))
                Case TransactionType.EDI810 : If NCR Then Processor = Join(New CustInvoice_NCR(m_User, Me))
                Case TransactionType.EDI861 : Processor = If(NCR, Join(New CustReceivingAdvice_NCR(m_User, Me)), Join(New CustReceivingAdvice_TabDelimited(m_User, Me)))
                Case TransactionType.EDI940 : Processor = If(NCR, Join(New WHOrders_NCR(m_User, Me)), Join(New WHOrders_TabDelimited(m_User, Me)))
                Case TransactionType.EDI945 : Processor = If(NCR, Join(New WHShipAdvice_NCR(m_User, Me)), Join(New WHShipAdvice_TabDelimited(m_User, Me)))
            End Select
            If Processor IsNot Nothing Then Processor.ProcessMailBox(m_Totals)
        Catch ex As Exception
            ' Any exception is counted as a crash against whichever summary is current, and the
            ' summaries gathered so far are still returned.
            Process_LogInfo(ex.SimpleStack, DataExchange.Log.EntryType.CrashNote)
        End Try
        Return m_Summaries
    End Function

    ''' <summary>
    ''' Each Join overload wires the processor's events to this instance before it runs. Processors
    ''' of orders, acknowledgements and warehouse ship advice get no FTPUpload handler.
    ''' </summary>
    Private Function Join(Processor As CustOrders) As Object
        AddHandler Processor.FoundItem, AddressOf Process_FoundItem
        AddHandler Processor.LogInfo, AddressOf Process_LogInfo
        Return Processor
    End Function
    Private Function Join(Processor As CustOrderAck) As Object
        AddHandler Processor.FoundItem, AddressOf Process_FoundItem
        AddHandler Processor.LogInfo, AddressOf Process_LogInfo
        Return Processor
    End Function
    ''' <summary>
    ''' Ship notices, invoices, receiving advice and warehouse orders also raise FTPUpload for each
    ''' file they write.
    ''' </summary>
    Private Function Join(Processor As CustShipNotice) As Object
        AddHandler Processor.FoundItem, AddressOf Process_FoundItem
        AddHandler Processor.LogInfo, AddressOf Process_LogInfo
        AddHandler Processor.FTPUpload, AddressOf Process_FTPUpload
        Return Processor
    End Function
    Private Function Join(Processor As CustInvoice) As Object
        AddHandler Processor.FoundItem, AddressOf Process_FoundItem
        AddHandler Processor.LogInfo, AddressOf Process_LogInfo
        AddHandler Processor.FTPUpload, AddressOf Process_FTPUpload
        Return Processor
    End Function
    Private Function Join(Processor As CustReceivingAdvice) As Object
        AddHandler Processor.FoundItem, AddressOf Process_FoundItem
        AddHandler Processor.LogInfo, AddressOf Process_LogInfo
        AddHandler Processor.FTPUpload, AddressOf Process_FTPUpload
        Return Processor
    End Function
    Private Function Join(Processor As WHOrders) As Object
        AddHandler Processor.FoundItem, AddressOf Process_FoundItem
        AddHandler Processor.LogInfo, AddressOf Process_LogInfo
        AddHandler Processor.FTPUpload, AddressOf Process_FTPUpload
        Return Processor
    End Function
    Private Function Join(Processor As WHShipAdvice) As Object
        AddHandler Processor.FoundItem, AddressOf Process_FoundItem
        AddHandler Processor.LogInfo, AddressOf Process_LogInfo
        Return Processor
    End Function

    ''' <summary>
    ''' A processor names the summary of each file it takes up; later notes count against it.
    ''' </summary>
    Private Sub Process_FoundItem(Totals As Summary)
        ' From here on, notes count against this summary. A summary reported again is not added
        ' twice.
        m_Totals = Totals
        If Not m_Summaries.Contains(Totals) Then m_Summaries.Add(Totals)
    End Sub

    Private Sub Process_LogInfo(Message As String, EntryType As DataExchange.Log.EntryType)
        ' Other entry types add no count but still append their message.
        Select Case EntryType
            Case DataExchange.Log.EntryType.InformationNote : m_Totals.InformationCount += 1
            Case DataExchange.Log.EntryType.WarningNote : m_Totals.WarningCount += 1
            Case DataExchange.Log.EntryType.ErrorNote : m_Totals.ErrorCount += 1
            Case DataExchange.Log.EntryType.CrashNote : m_Totals.CrashCount += 1
        End Select
        ' Messages build up one per line in the current summary.
        If Message.IsNotEmpty Then m_Totals.NodeMessage &= Message & Environment.NewLine
    End Sub

    Private Sub Process_FTPUpload(FullName As String)
        ' Uses the partner of the current summary's mailbox. When its FTP is off, the file stays
        ' local and nothing is logged.
        If Not FTPEnabled(m_Totals.Box.PartnerID) Then Return
        ' The local path is split into name and folder, and the file goes to the partner's FTP in
        ' path.
        For Each Message As String In FTPClient(m_Totals.Box.PartnerID).UploadFile(IO.Path.GetFileName(FullName), IO.Path.GetDirectoryName(FullName), FTPPathIn(m_Totals.Box.PartnerID))
            Process_LogInfo(Message, DataExchange.Log.EntryType.InformationNote)
        Next
    End Sub

    ''' <summary>
    ''' An FTP client with the partner's login; its error messages count as errors of the run.
    ''' </summary>
    Private Function FTPClient(PartnerID As String) As FTP
        ' A new client is made per call. Its Message event is logged as an error note, so each FTP
        ' message raises the current ErrorCount.
        Dim Client As New FTP(FTPUser(PartnerID), FTPPass(PartnerID))
        AddHandler Client.Message, Sub(Message As String) Process_LogInfo(Message, DataExchange.Log.EntryType.ErrorNote)
        Return Client
    End Function
#End Region

#Region "Static Shared Utility Functions"
    Public Shared Function EDIFile_AddMatches(ByVal Path As String, ByVal Pattern As String, ByVal TransactionID As String, Optional FileList As List(Of String) = Nothing) As List(Of String)
        If FileList Is Nothing Then FileList = New List(Of String)
        ' Path must be an existing folder, otherwise GetFiles throws.
        Dim di As New System.IO.DirectoryInfo(Path)
        Dim extFilter As String = IO.Path.GetExtension(Pattern)
        Dim aryFi As System.IO.FileInfo() = di.GetFiles(Pattern)
        Dim fi As System.IO.FileInfo
        For Each fi In aryFi
            ' Workaround for extension filter bug.
            If extFilter.IsEqual(".*") OrElse fi.Name.EndsWith(extFilter) Then
                Dim sFileName = IO.Path.Combine(Path, fi.Name)
                ' Only 945 files are checked. The first line, split on tabs, needs at least four
                ' fields starting with "S", then "945". For example, "S<tab>945<tab>x<tab>y" is
                ' kept, while "S<tab>940…" or a two-field or empty first line is skipped. OrElse
                ' keeps field 1 from being read on short lines.
                If TransactionID = "945" Then
                    Using objReader As New System.IO.StreamReader(sFileName, System.Text.Encoding.UTF8)
                        Dim aryFields() As String = Split(objReader.ReadLine(), vbTab)
                        Select Case TransactionID
                            Case "945"
                                If Not (aryFields.Length >= 4 AndAlso aryFields(0) = "S") OrElse aryFields(1) <> "945" Then
                                    ' Not a 945 transmission -- File is skipped.
                                    sFileName = ""
                                End If
                        End Select
                    End Using
                End If
                ' Names already listed are skipped, so one list can be passed across several calls
                ' to build up matches from many folders.
                If sFileName.IsNotEmpty AndAlso FileList.Contains(sFileName).IsFalse Then
                    FileList.Add(sFileName)
                End If
            End If
        Next
        Return FileList
    End Function
    Public Shared Sub EDIFile_Cleanup(ByVal FileName As String, Optional ByRef Message As String = "", Optional OperationSucceeded As Boolean = True)
        ' Restore or discard the working copy of a mailbox file after a client mailbox operation.
        If FileName.IsNotEmpty Then
            ' Errors below are not thrown; they are joined into Message, separated by commas.
            Dim WorkingFileName As String = FileName & NAMESUFFIX_WORKING
            If OperationSucceeded Then
                ' First delete the original file, if it is still hanging out.
                If IO.File.Exists(FileName) Then
                    Try
                        ' The original must be gone before the move, because IO.File.Move fails
                        ' when the target exists.
                        IO.File.Delete(FileName)
                    Catch ex As Exception
                        If Message.IsEmpty Then
                            Message = ex.Message
                        Else
                            Message &= "," & ex.Message
                        End If
                    End Try
                End If
                ' Then move the *.wrk file back to the original name, if it is still hanging out.
                If IO.File.Exists(WorkingFileName) Then
                    Try
                        IO.File.Move(WorkingFileName, FileName)
                    Catch ex As Exception
                        If Message.IsEmpty Then
                            Message = ex.Message
                        Else
                            Message &= "," & ex.Message
                        End If
                    End Try
                End If
            Else
                ' On failure, only the working copy is removed; the original name is left as it
                ' is.
                If IO.File.Exists(WorkingFileName) Then
                    Try
                        ' Not actually moving it back, just deleting it to avoid infinite retries.
                        IO.File.Delete(WorkingFileName)
                    Catch ex As Exception
                        If Message.IsEmpty Then
                            Message = ex.Message
                        Else
                            Message &= "," & ex.Message
                        End If
                    End Try
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves the listed files to the History subfolder.
    ''' </summary>
    Public Shared Sub EDIFile_MoveToHistory(FileList As List(Of String), Optional FilePrefix As String = "", Optional FileSuffix As String = "")
        For Each f In FileList
            EDIFile_MoveToHistory(f, FilePrefix, FileSuffix)
        Next
    End Sub
    Public Shared Sub EDIFile_MoveToHistory(Filename As String, Optional FilePrefix As String = "", Optional FileSuffix As String = "")
        ' Only whether a prefix was passed matters. The marker's length is always cut, so
        ' "--file:C:\in\a.txt" becomes "C:\in\a.txt".
        If FilePrefix.Length > 0 Then
            Filename = Filename.Substring(NAMEPREFIX_COLLECTED.Length)
        End If
        ' Save the processed file to the History subfolder (in same parent folder)
        Dim sHistoryPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(Filename), "History")
        Try
            ' Errors creating the folder are ignored; a missing folder then surfaces as an error
            ' from the Move below.
            If Not IO.Directory.Exists(sHistoryPath) Then IO.Directory.CreateDirectory(sHistoryPath)
        Catch ex As Exception
        End Try
        ' Then save the file to the History subfolder (in same parent folder)
        sHistoryPath = IO.Path.Combine(sHistoryPath, IO.Path.GetFileName(Filename))
        ' The suffix is added to the source name after the history name is fixed. For example,
        ' C:\in\a.txt with ".wrk" moves C:\in\a.txt.wrk to C:\in\History\a.txt.
        If FileSuffix.Length > 0 Then
            Filename &= FileSuffix
        End If

        Try
            If IO.File.Exists(sHistoryPath) Then IO.File.Delete(sHistoryPath)
        Catch

        Finally
            ' The move runs in Finally, so it is attempted even when deleting an older history
            ' copy failed; Move then throws because that target exists.
            IO.File.Move(Filename, sHistoryPath)
        End Try
    End Sub
    Public Shared Function OrderWorkflowStatus_GetGUID(Session As ACCTivate.Session, WorkflowStatus As String) As String
        ' The status text is passed as a parameter. TOP 1 returns a single GUID even when several
        ' rows share a status name.
        Return ReturnValue(Session, "SELECT TOP 1 [GUIDOrderWorkFlowStatus] FROM [dbo].[tbOrderWorkFlowStatus] WHERE [WorkFlowStatus]=@WorkFlowStatus",
                           New SqlParameter("@WorkFlowStatus", WorkflowStatus)).ToString()
    End Function
#End Region

End Class
End Namespace
