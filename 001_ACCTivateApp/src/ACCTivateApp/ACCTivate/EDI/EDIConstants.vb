' Shared EDI constants plus two data classes used during import and export. The constant classes
' hold format codes, interchange versions, file-name mask tokens, partner kinds, log result
' markers, and transaction codes with their groupings and display names. MailBox describes where a
' transaction's file lives and which records a run selects; it uses TransactionType.IncomingTypes
' and the FileMaskDef tokens to shape its file mask. Summary holds a MailBox and carries the
' counters and first/last IDs of one run, and reports failure from its error and crash counts.
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.EDI

Namespace ACCTivateApp.ACCTivate.EDI
    ''' <summary>
    ''' Indicates import or export files.
    ''' </summary>
    Public NotInheritable Class FileFormatType
        'Flat file and XML both colloquially called TAB format.
        Public Const TabDelimited As String = "TAB"
        ''' <summary>
        ''' The NCR ship-notice exporter compares MailBox.FileFormat against this value to decide
        ''' whether a mailbox is its own.
        ''' </summary>
        Public Const NCR_X12 As String = "NCR"
        Public Const XML As String = "XML"
    End Class
    ''' <summary>
    ''' Interchange control versions the X12 engine knows how to write.
    ''' </summary>
    Public NotInheritable Class InterchangeControlVersion
        ''' <summary>
        ''' Each value is a five-character code handed to the X12 constructor. The NCR ship-notice
        ''' export uses Version_3020.
        ''' </summary>
        Public Const Version_3020 As String = "00302"
        Public Const Version_3070 As String = "00307"
        Public Const Version_4010 As String = "00401"
        Public Const Version_4030 As String = "00403"
        Public Const Version_4060 As String = "00406"
        Public Const Version_5030 As String = "00503"
    End Class
    ''' <summary>
    ''' Constants in file names that get expanded by the File class.
    ''' </summary>
    Public NotInheritable Class FileMaskDef
        ''' <summary>
        ''' These tokens are written into MailBoxFileMask. MailBox.New strips FileStamp and
        ''' TimeStamp from incoming masks, and FullPath replaces FileStamp with zeros when not
        ''' writing to the database. The remaining tokens are expanded by File_ExpandMask.
        ''' </summary>
        Public Const PartnerID As String = "%PARTNERID%"
        Public Const TransactionID As String = "%TRANSACTIONID%"
        Public Const BranchID As String = "%BRANCHID%"
        Public Const FileStamp As String = "%FILESTAMP%"
        Public Const TimeStamp As String = "%TIMESTAMP%"
        Public Const SystemInPath As String = "%SYSTEMINPATH%"
        Public Const SystemOutPath As String = "%SYSTEMOUTPATH%"
    End Class
    Public NotInheritable Class PartnerType
        Public Const Customer As String = "C"
        Public Const Vendor As String = "V"
        Public Const Warehouse As String = "W"
    End Class
    ''' <summary>
    ''' When writing to the log, this is the type of message.
    ''' </summary>
    Public NotInheritable Class ProcessingResult
        'fro notes start with these
        Public Const Success As String = "success"
        ''' <summary>
        ''' ProcessFile passes Success or Failure as the result argument of its closing log note.
        ''' </summary>
        Public Const Failure As String = "failure"
        'for others
        Public Const FTPDone As String = "ftpdone"
        Public Const Refresh As String = ""
    End Class
    ''' <summary>
    ''' An (unselected, default) selector UI defines which transactions show up.
    ''' </summary>
    Public NotInheritable Class TransactionType
        Public Const EDI810 As String = "810"
        Public Const EDI850 As String = "850"
        Public Const EDI855 As String = "855"
        Public Const EDI856 As String = "856"
        Public Const EDI861 As String = "861"
        Public Const EDI940 As String = "940"
        Public Const EDI945 As String = "945"
        Public Const EDI997 As String = "997"
        ''' <summary>
        ''' The groupings split SupportedTypes two ways. IncomingTypes and OutgoingTypes together
        ''' hold all eight codes with no overlap, and so do CustomerTypes and WarehouseTypes.
        ''' NCRTypes matches CustomerTypes, while NonNCRTypes leaves out 997, 855 and 861.
        ''' </summary>
        Public Shared SupportedTypes() As String = New String() {EDI850, EDI997, EDI855, EDI856, EDI861, EDI940, EDI945, EDI810}
        Public Shared NCRTypes() As String = New String() {EDI850, EDI997, EDI855, EDI856, EDI861, EDI810}
        Public Shared NonNCRTypes() As String = New String() {EDI850, EDI856, EDI940, EDI945, EDI810}
        ''' <summary>
        ''' MailBox.New checks a transaction against this list to decide whether to strip the stamp
        ''' tokens from its mask.
        ''' </summary>
        Public Shared IncomingTypes() As String = New String() {EDI850, EDI945}         'comes Into ACCTivate
        Public Shared OutgoingTypes() As String = New String() {EDI997, EDI855, EDI856, EDI861, EDI940, EDI810} 'goes Out of ACCTivate
        Public Shared CustomerTypes() As String = New String() {EDI850, EDI997, EDI855, EDI856, EDI861, EDI810} 'traded with customers
        Public Shared WarehouseTypes() As String = New String() {EDI945, EDI940} 'traded electronically with warehouses

    End Class
    ''' <summary>
    ''' The mail box for imports and exports is called...
    ''' </summary>
    Public NotInheritable Class TransactionTypeName
        Public Const EDI810_CUST As String = "Customer Invoice"
        Public Const EDI850_CUST As String = "Customer Purchase Order"
        Public Const EDI855_CUST As String = "Customer Order Acknowledgement"
        Public Const EDI856_CUST As String = "Customer Advance Ship Notice"
        Public Const EDI861_CUST As String = "Customer Receiving Advice"
        Public Const EDI940_WHSE As String = "Warehouse Order"
        Public Const EDI945_WHSE As String = "Warehouse Shipment"
        Public Const EDI997_CUST As String = "Functional Acknowledgement"
        ''' <summary>
        ''' Get a name, given a number.
        ''' </summary>
        Public Shared ReadOnly Property Item(ByVal TransactionID As String) As String
            Get
                ' Matches on the numeric code string. The codes 940 and 945 map to warehouse
                ' names, every other known code maps to a customer name, and an unknown code
                ' returns an empty string.
                Select Case TransactionID
                    Case TransactionType.EDI810 : Return EDI810_CUST
                    Case TransactionType.EDI850 : Return EDI850_CUST
                    Case TransactionType.EDI855 : Return EDI855_CUST
                    Case TransactionType.EDI856 : Return EDI856_CUST
                    Case TransactionType.EDI861 : Return EDI861_CUST
                    Case TransactionType.EDI940 : Return EDI940_WHSE
                    Case TransactionType.EDI945 : Return EDI945_WHSE
                    Case TransactionType.EDI997 : Return EDI997_CUST
                    Case Else : Return ""
                End Select
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Always exporting to a directory and filename, importing from the same. Relative to many things.
    ''' </summary>
    Public Class MailBox
        Public PartnerID As String = ""
        Public FileFormat As String = ""
        Public TransactionID As String = ""
        Public MailBoxPath As String = ""
        Public MailBoxFileMask As String = ""
        Public MailBoxFileExt As String = "" 'tab or 'xml' file extension
        'selector UI items
        Public SelectionDate As Date = Nothing
        Public ResubmitDate As Date = Nothing
        Public ResubmitFrom As String = ""
        Public ResubmitTo As String = ""
        '
        Public Sub New(ByVal PartnerID As String,
                       ByVal FileFormat As String,
                       ByVal TransactionID As String,
                       ByVal MailBoxPath As String,
                       ByVal MailBoxFileMask As String,
                       ByVal MailBoxFileExt As String)
            '
            Me.PartnerID = PartnerID
            Me.FileFormat = FileFormat
            Me.TransactionID = TransactionID
            Me.MailBoxPath = MailBoxPath
            ' Incoming masks lose their stamp tokens and any dots left empty. For example,
            ' "PO.%FILESTAMP%.%TIMESTAMP%" becomes "PO..", then "PO.", then "PO".
            If TransactionID.IsIn(TransactionType.IncomingTypes) Then
                Me.MailBoxFileMask = MailBoxFileMask _
                     .Replace(FileMaskDef.FileStamp, "") _
                     .Replace(FileMaskDef.TimeStamp, "") _
                     .Replace("..", ".").TrimEnd("."c) 'sometimes a filemask will produce a '..' string when a constant is not replaced - when the replacement was zero length.
            Else
                Me.MailBoxFileMask = MailBoxFileMask
            End If
            Me.MailBoxFileExt = MailBoxFileExt
        End Sub
        ''' <summary>
        ''' Builds the unexpanded path first, then lets File_ExpandMask resolve the remaining tokens
        ''' with the session.
        ''' </summary>
        Public Overloads Function FullPath(ByVal Session As Session, ByVal WriteToDatabase As Boolean) As String
            Return EDIShared.File_ExpandMask(Session, FullPath(WriteToDatabase))
        End Function
        ''' <summary>
        ''' When WriteToDatabase is False, FileStamp becomes eight zeros. For example, mask
        ''' "ASN_%FILESTAMP%" with extension "txt" gives "ASN_00000000.txt" under MailBoxPath.
        ''' </summary>
        Public Overloads Function FullPath(Optional ByVal WriteToDatabase As Boolean = False) As String
            Dim MaskedFilePart As String = MailBoxFileMask
            If Not WriteToDatabase Then MaskedFilePart = MaskedFilePart.ReplaceThis(FileMaskDef.FileStamp, "00000000")
            Return IO.Path.Combine(MailBoxPath, MaskedFilePart & "." & MailBoxFileExt)
        End Function
        Public Sub ClearFilters()
            SelectionDate = Nothing
            ResubmitDate = Nothing
            ResubmitFrom = ""
            ResubmitTo = ""
        End Sub
        ''' <summary>
        ''' The range is valid only when both ends are present and From is not greater than To,
        ''' ignoring case. The comparison is textual, so "9" to "10" counts as reversed.
        ''' </summary>
        Private Function RangeIsValid() As Boolean
            Return (Not (ResubmitFrom.IsEmpty Or ResubmitTo.IsEmpty)) And (ResubmitFrom.ToUpper <= ResubmitTo.ToUpper)
        End Function
        ''' <summary>
        ''' Checks the conditions in the same order as RangeIsValid and returns the message for the
        ''' first one that fails, or an empty string when none fails.
        ''' </summary>
        Private Function RangeErrMsg() As String
            If ResubmitFrom.IsEmpty Then Return "No beginning invoice number given."
            If ResubmitTo.IsEmpty Then Return "No ending invoice number given."
            If ResubmitFrom.ToUpper > ResubmitTo.ToUpper Then Return "The beginning invoice number is larger than the ending number."
            Return ""
        End Function
        ''' <summary>
        ''' Priority order: a SelectionDate wins, then a ResubmitDate, then a valid number range,
        ''' otherwise NotSubmitted. The NCR exporter marks shipments exported only for NotSubmitted
        ''' and SubmitDate.
        ''' </summary>
        Public Function SelectionMethod() As SelectionType
            Select Case True
                Case (SelectionDate <> Nothing)
                    Return SelectionType.SubmitDate
                Case ResubmitDate <> Nothing
                    Return SelectionType.ReSubmitByDate
                Case RangeIsValid()
                    Return SelectionType.ReSubmitByNumber
                Case Else
                    Return SelectionType.NotSubmitted
            End Select
        End Function
        ''' <summary>
        ''' The "|" is a placeholder between each label and its value. Single-line output uses
        ''' "Label:value" pairs separated by ", ". Multi-line output puts each pair on its own line
        ''' with a colon and a tab.
        ''' </summary>
        Public Overloads Function ToString(Optional ByVal MultiLine As Boolean = False) As String
            Dim ret As String = "PartnerID|" & PartnerID &
                ", FileFormat|" & FileFormat &
                ", TransactionID|" & TransactionID &
                ", MailBoxPath|" & MailBoxPath &
                ", MailBoxFileMask|" & MailBoxFileMask &
                ", MailBoxFileExt|" & MailBoxFileExt &
                ", FullPath|" & FullPath() &
                ", SelectionDate|" & SelectionDate.AsSortableString &
                ", ReSubmitDate|" & ResubmitDate.AsSortableString &
                ", ResubmitFrom|" & ResubmitFrom &
                ", ResubmitTo|" & ResubmitTo
            If MultiLine Then
                Return ret.Replace(", ", Environment.NewLine).Replace("|", ":" & vbTab)
            Else
                Return ret.Replace("|", ":")
            End If
        End Function
    End Class
    ''' <summary>
    ''' Used by the EDIShared class to write up results of an import or export process.
    ''' </summary>
    Public Class Summary
        Public SummaryOf As String
        Public Box As MailBox
        Public FileName As String
        Public WriteToDatabase As Boolean
        Public tnEDI As EDINode
        Public NodeMessage As String 'putting this here since this thing gets passed around a lot.
        '
        Public ItemCount As Integer 'like number of orders or number of invoices.
        Public LineCount As Integer 'like number of lines or tabs.
        Public LineNumber As Integer
        Public TotalLines As Integer 'from recordsets
        '
        Public FirstID As String
        Public LastID As String
        '
        Public InformationCount As Integer
        Public WarningCount As Integer
        Public ErrorCount As Integer
        Public CrashCount As Integer
        '
        Public Sub New(ByVal Box As MailBox,
                       ByVal FileName As String,
                       ByVal SummaryOf As String,
                       ByVal WriteToDatabase As Boolean)
            Me.Box = Box
            Me.FileName = FileName
            Me.SummaryOf = SummaryOf
            Me.WriteToDatabase = WriteToDatabase
        End Sub
        ''' <summary>
        ''' Only errors and crashes make a run failed; warnings and information notes do not.
        ''' </summary>
        Public ReadOnly Property Failed As Boolean
            Get
                Return (ErrorCount + CrashCount) > 0
            End Get
        End Property
        ''' <summary>
        ''' Joins the mailbox folder with FileName as stored, without expanding any mask tokens.
        ''' </summary>
        Public Function FullPath() As String
            Return IO.Path.Combine(Box.MailBoxPath, FileName)
        End Function
        ''' <summary>
        ''' LineNumber, TotalLines, FirstID and LastID are kept. Only the message counters and the
        ''' item and line counts are zeroed before WriteToDatabase is switched.
        ''' </summary>
        Public Sub ClearCounts(ByVal WriteToDatabase As Boolean)
            'changes WriteToDatabase so that we know to commit or not commit and maybe run a second pass.
            ItemCount = 0
            LineCount = 0
            InformationCount = 0
            WarningCount = 0
            ErrorCount = 0
            CrashCount = 0
            Me.WriteToDatabase = WriteToDatabase
        End Sub
        ''' <summary>
        ''' Reads Box fields directly, so Box must be set before this is called. When tnEDI is
        ''' Nothing, the node text is replaced by "no tnEDI".
        ''' </summary>
        Public Overloads Function ToString(Optional ByVal MultiLine As Boolean = False) As String
            Dim ret As String = "PartnerID|" & Box.PartnerID &
                ", TransactionID|" & Box.TransactionID &
                ", FileName|" & FileName &
                ", ItemCount|" & ItemCount.ToString &
                ", LineCount|" & LineCount.ToString &
                ", LineNumber|" & LineNumber.ToString &
                ", TotalLines|" & TotalLines.ToString &
                ", InformationCount|" & InformationCount.ToString &
                ", WarningCount|" & WarningCount.ToString &
                ", ErrorCount|" & ErrorCount.ToString &
                ", CrashCount|" & CrashCount.ToString &
                ", WriteToDatabase|" & WriteToDatabase.ToString &
                ", lvItem|" & If(tnEDI IsNot Nothing, tnEDI.Text, "no tnEDI")
            If MultiLine Then
                Return ret.Replace(", ", Environment.NewLine).Replace("|", ":" & vbTab)
            Else
                Return ret.Replace("|", ":")
            End If
        End Function
    End Class
    '
End Namespace
