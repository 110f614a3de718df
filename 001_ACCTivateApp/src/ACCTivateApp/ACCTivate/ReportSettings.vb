' Loads a report's definition and this computer's printer assignment from the database, finds the
' report file on disk, and holds the print options that a print dialog can edit. The session-based
' constructor and LoadByReportID read tbPrinterAssignment, tbReportDefinition and
' tbReportParameters in that order. NewByReportPath builds settings for a bare file with neutral
' defaults. PrinterSetup pushes the stored printer, copies, collation, duplex, page range, tray,
' paper size and orientation into a PrintDialog, and on OK writes the user's choices back into the
' same fields. Paper dimensions are kept in twips and converted to and from the hundredths of an
' inch used by System.Drawing.Printing.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
Public Class ReportSettings
    Implements ACCTivateAppInterfaces.IReportSettings

    ''' <summary>
    ''' Used for the database reads at load, and later for the company report directory in
    ''' FileModified and the license check through Session.Application.
    ''' </summary>
    Private m_Session As Session
    Private m_ReportID As String
    Private m_ReportFileName As String
    Private m_ReportPath As String
    Private m_ReportTitle As String
    ''' <summary>
    ''' UTC last-write time of the report file, captured at load for FileModified to compare
    ''' against. It stays at the Date default when the file was not found or its metadata could not
    ''' be read.
    ''' </summary>
    Private m_ReportModifiedTimestamp As Date

    Private m_DriverName As String
    Private m_PrinterName As String
    Private m_PortName As String

    Private m_Module As String
    Private m_SubModule As String
    Private m_DocumentType As String

    Private m_PaperSource As Integer
    Private m_PaperSize As Integer
    ''' <summary>
    ''' Dimensions and margins are in twips (1440 per inch). For example, an 8.5-inch width is
    ''' 12240.
    ''' </summary>
    Private m_PaperWidthInTwips As Integer
    Private m_PaperHeightInTwips As Integer
    Private m_LeftMarginInTwips As Integer
    Private m_TopMarginInTwips As Integer
    Private m_RightMarginInTwips As Integer
    Private m_BottomMarginInTwips As Integer

    ''' <summary>
    ''' Starts at one copy so an instance built through the protected constructor still prints once.
    ''' </summary>
    Private m_Copies As Integer = 1
    Private m_Collate As Boolean
    ''' <summary>
    ''' DefaultSource holds a printer tray RawKind that GetPaperSource matches, and PrinterSetup
    ''' stores the chosen tray's RawKind back here. Duplex is compared against the Printing.Duplex
    ''' values.
    ''' </summary>
    Private m_DefaultSource As Integer
    Private m_Duplex As Integer

    Private m_PermissionGroup As String
    Private m_Permission As String

    ''' <summary>
    ''' A zero bound means all pages. PrinterSetup treats the range as SomePages only when both
    ''' bounds are at least 1, and writes 0/0 back when the user picks all pages.
    ''' </summary>
    Private m_FromPage As Integer = 0
    Private m_ToPage As Integer = 0

    ''' <summary>
    ''' Both false means no orientation preference. Each setter clears the other flag when set to
    ''' True, so at most one of them is true.
    ''' </summary>
    Private m_Landscape As Boolean
    Private m_Portrait As Boolean

    Private m_LegacyCSVExport As Boolean

    ''' <summary>
    ''' Throws ACCTivateException with the loader's message when the definition row is missing, so
    ''' callers never get a half-filled object.
    ''' </summary>
    Public Sub New(ByVal Session As Session, ByVal ReportID As String)

        Dim CheckMessage As String = ""
        InitByReportID(Session, ReportID, CheckMessage)
        If CheckMessage <> "" Then Throw New ACCTivateException(CheckMessage)

    End Sub

    ''' <summary>
    ''' Non-throwing form: on failure it returns Nothing and leaves the reason in Message; on
    ''' success Message comes back as an empty string.
    ''' </summary>
    Public Shared Function LoadByReportID(ByVal Session As Session, ByVal ReportID As String, ByRef Message As String) As ReportSettings

        Dim ReportSettings As New ReportSettings()
        ReportSettings.InitByReportID(Session, ReportID, Message)

        If Message <> "" Then
            Return Nothing
        End If


        Return ReportSettings

    End Function

    ''' <summary>
    ''' The printer assignment is optional, and without a row the printer fields stay Nothing and
    ''' tray/duplex stay 0. The definition row is required, and parameters load only after it is
    ''' found.
    ''' </summary>
    Private Sub InitByReportID(ByVal Session As Session, ByVal ReportID As String, ByRef Message As String)
        m_Session = Session

        Dim Query As String
        ' The CASE ordering sorts a row for this computer's name ahead of the '*' wildcard row, so
        ' a per-machine assignment comes first when both exist.
        Query = "SELECT * FROM tbPrinterAssignment WHERE ReportID=" & Common.DBQuote(ReportID, True) & " AND (ComputerName='*' OR ComputerName=" & Common.DBQuote(Common.GetComputerName(), True) & ") ORDER BY CASE WHEN ComputerName='*' THEN 1 ELSE 0 END"
        Dim RS As DataRow
        RS = Session.Connections.ReturnDataRow(Query, "tbPrinterAssignment")
        If Not RS Is Nothing Then
            m_PrinterName = Common.CStr2(RS("PrinterName"))
            m_DriverName = Common.CStr2(RS("PrinterDriver"))
            m_PortName = Common.CStr2(RS("PrinterPort"))
            m_DefaultSource = Common.DefaultIfNull(Of Integer)(RS("DefaultSource"), 0)
            m_Duplex = Common.DefaultIfNull(Of Integer)(RS("Duplex"), 0)
        End If

        ' PaperSize is selected as NULL, so the definition supplies no paper size and m_PaperSize
        ' falls back to the 0 default below.
        Query = "SELECT ReportID,ReportFileName,Module,SubModule,DocumentType,NULL AS PaperSize,[Copies],[Collate],PaperSource,Description,PermissionGroup,Permission,LegacyCSVExport FROM tbReportDefinition WHERE ReportID=" & Common.DBQuote(ReportID, True)
        RS = Session.Connections.ReturnDataRow(Query, "tbPrinterAssignment")
        ' A missing definition is the only failure this loader reports. Exiting here also skips
        ' the parameter query.
        If RS Is Nothing Then
            Message = "Report definition for '" & ReportID & "' not found."
            Exit Sub
        Else
            m_ReportFileName = Common.CStr2(RS("ReportFileName"))
            ' The path is "" when the file is in neither report directory, and then the existence
            ' check below skips the timestamp.
            m_ReportPath = GetReportFilepath(Session.Company, m_ReportFileName)
            ' Metadata errors are swallowed so the load still succeeds. The timestamp keeps its
            ' default, and FileModified will then report a change.
            Try
                If IO.File.Exists(m_ReportPath) Then
                    m_ReportModifiedTimestamp = (New IO.FileInfo(m_ReportPath)).LastWriteTimeUtc
                End If
            Catch ex As System.Exception
            End Try
            m_ReportID = Common.CStr2(RS("ReportID"))
            m_Module = Common.CStr2(RS("Module"))
            m_SubModule = Common.CStr2(RS("SubModule"))
            m_DocumentType = Common.CStr2(RS("DocumentType"))
            m_ReportTitle = Common.CStr2(RS("Description"))
            ' Zero paper size and dimensions mean no preference. PrinterSetup only looks up a
            ' paper size when PaperSize is nonzero.
            m_PaperSize = Common.DefaultIfNull(Of Integer)(RS("PaperSize"), 0)
            m_PaperWidthInTwips = 0
            m_PaperHeightInTwips = 0
            m_LeftMarginInTwips = 0
            m_TopMarginInTwips = 0
            m_RightMarginInTwips = 0
            m_BottomMarginInTwips = 0
            m_Collate = Common.FalseIfNull(RS("Collate"))
            m_PaperSource = Common.DefaultIfNull(Of Integer)(RS("PaperSource"), 0)
            ' A null Copies column falls back to 1, matching the field initializer.
            m_Copies = Common.DefaultIfNull(Of Integer)(RS("Copies"), 1)
            m_PermissionGroup = Common.CStr2(RS("PermissionGroup"))
            m_Permission = Common.CStr2(RS("Permission"))
            m_LegacyCSVExport = Common.CBoolean(Common.CStr2(RS("LegacyCSVExport")), False, False)
        End If

        ' Parameter rows come back ordered by their Sequence column.
        m_ReportParameters = Session.Connections.ReturnDataTable("SELECT * FROM tbReportParameters WHERE ReportID=" & ReportID.DBQuote(True) & " ORDER BY Sequence", "tbReportParameters", False)

        ' Clearing Message marks success, which the constructor and LoadByReportID both test for.
        Message = ""

    End Sub

    ''' <summary>
    ''' Used by the factory methods. Fields keep their declared defaults (one copy, page bounds 0)
    ''' until the factory sets them.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Returns False only when the file name still resolves to the same path (case-insensitive) and
    ''' that file's UTC write time equals the one captured at load. A path that now resolves
    ''' elsewhere, such as a copy added to the custom directory, reports True, as do a missing file
    ''' and any exception.
    ''' </summary>
    Public ReadOnly Property FileModified As Boolean Implements IReportSettings.FileModified
        Get
            Try

                Dim PotentialFileName As String = GetReportFilepath(Session.Company, m_ReportFileName)
                If Not String.Equals(PotentialFileName, m_ReportPath, StringComparison.InvariantCultureIgnoreCase) Then
                    Return True
                End If

                ' check existing file first
                If IO.File.Exists(m_ReportPath) Then
                    Return Not (New IO.FileInfo(m_ReportPath).LastWriteTimeUtc.Equals(m_ReportModifiedTimestamp))
                End If
            Catch ex As System.Exception
            End Try

            Return True
        End Get
    End Property

    ''' <summary>
    ''' Builds settings for a file known only by its path, without database reads. Printer, driver
    ''' and port stay Nothing, ReportID is empty, and ReportParameters stays Nothing.
    ''' </summary>
    Public Shared Function NewByReportPath(ByVal Session As Session, ByVal ReportPath As String) As ReportSettings

        Dim ReportSettings As New ReportSettings()

        ReportSettings.m_Session = Session

        ReportSettings.m_ReportFileName = Common.Basename(ReportPath)
        ReportSettings.m_ReportPath = ReportPath
        ReportSettings.m_ReportID = ""

        ReportSettings.m_Module = ""
        ReportSettings.m_SubModule = ""
        ReportSettings.m_DocumentType = ""

        ReportSettings.m_ReportTitle = ""
        ReportSettings.m_PaperSize = 0
        ReportSettings.m_PaperWidthInTwips = 0
        ReportSettings.m_PaperHeightInTwips = 0
        ReportSettings.m_LeftMarginInTwips = 0
        ReportSettings.m_TopMarginInTwips = 0
        ReportSettings.m_RightMarginInTwips = 0
        ReportSettings.m_BottomMarginInTwips = 0
        ReportSettings.m_Collate = False
        ReportSettings.m_PaperSource = 0
        ReportSettings.m_Copies = 1

        ReportSettings.m_PermissionGroup = ""
        ReportSettings.m_Permission = ""

        ReportSettings.m_LegacyCSVExport = False

        Return ReportSettings

    End Function

    Public ReadOnly Property Session() As Session
        Get
            Return m_Session
        End Get
    End Property

    ''' <summary>
    ''' Private explicit implementation: class users see the concrete Session type, while
    ''' IReportSettings users get it as ISession.
    ''' </summary>
    Private ReadOnly Property ISession() As ACCTivateAppInterfaces.ISession Implements ACCTivateAppInterfaces.IReportSettings.Session
        Get
            Return Session
        End Get
    End Property

    Public Property DriverName() As String Implements IReportSettings.DriverName
        Get
            Return m_DriverName
        End Get
        Set(ByVal Value As String)
            m_DriverName = Value
        End Set
    End Property

    Public Property PrinterName() As String Implements IReportSettings.PrinterName
        Get
            Return m_PrinterName
        End Get
        Set(ByVal Value As String)
            m_PrinterName = Value
        End Set
    End Property

    Public Property PortName() As String Implements IReportSettings.PortName
        Get
            Return m_PortName
        End Get
        Set(ByVal Value As String)
            m_PortName = Value
        End Set
    End Property

    Public Property PaperSize() As Integer Implements IReportSettings.PaperSize
        Get
            Return m_PaperSize
        End Get
        Set(ByVal Value As Integer)
            m_PaperSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Not part of IReportSettings. PrinterSetup fills it from the chosen paper in twips and passes
    ''' it to GetPaperSize when matching by dimensions.
    ''' </summary>
    Public Property PaperWidthInTwips() As Integer
        Get
            Return m_PaperWidthInTwips
        End Get
        Set(ByVal Value As Integer)
            m_PaperWidthInTwips = Value
        End Set
    End Property

    Public Property PaperHeightInTwips() As Integer
        Get
            Return m_PaperHeightInTwips
        End Get
        Set(ByVal Value As Integer)
            m_PaperHeightInTwips = Value
        End Set
    End Property

    Public Property LeftMarginInTwips() As Integer
        Get
            Return m_LeftMarginInTwips
        End Get
        Set(ByVal Value As Integer)
            m_LeftMarginInTwips = Value
        End Set
    End Property

    Public Property TopMarginInTwips() As Integer
        Get
            Return m_TopMarginInTwips
        End Get
        Set(ByVal Value As Integer)
            m_TopMarginInTwips = Value
        End Set
    End Property

    Public Property RightMarginInTwips() As Integer
        Get
            Return m_RightMarginInTwips
        End Get
        Set(ByVal Value As Integer)
            m_RightMarginInTwips = Value
        End Set
    End Property

    Public Property BottomMarginInTwips() As Integer
        Get
            Return m_BottomMarginInTwips
        End Get
        Set(ByVal Value As Integer)
            m_BottomMarginInTwips = Value
        End Set
    End Property

    Public Property ReportTitle() As String Implements IReportSettings.ReportTitle
        Get
            Return m_ReportTitle
        End Get
        Set(ByVal Value As String)
            m_ReportTitle = Value
        End Set
    End Property

    Public ReadOnly Property ReportID() As String Implements IReportSettings.ReportID
        Get
            Return m_ReportID
        End Get
    End Property

    Public ReadOnly Property [Module]() As String Implements IReportSettings.[Module]
        Get
            Return m_Module
        End Get
    End Property

    Public ReadOnly Property SubModule() As String Implements IReportSettings.SubModule
        Get
            Return m_SubModule
        End Get
    End Property

    ''' <summary>
    ''' Display name derived from Module through GetModuleName.
    ''' </summary>
    Public ReadOnly Property ModuleName() As String Implements IReportSettings.ModuleName
        Get
            Return GetModuleName([Module])
        End Get
    End Property

    ''' <summary>
    ''' Maps internal module IDs to display names. Any unrecognized ID is returned unchanged.
    ''' </summary>
    Public Shared Function GetModuleName(ReportModuleID As String) As String
        Select Case ReportModuleID
            Case "CustomerInfo"
                Return "Customer Information"
            Case "OrderProcessing"
                Return "Sales Order"
            Case "Purchasing"
                Return "Purchasing"
            Case "Inventory"
                Return "Inventory Management"
            Case "JobMgmt"
                Return "Job Management"
            Case "Issue"
                Return "Business Activity"
            Case "Shipping"
                Return "Packaging/Shipping"
            Case Else
                Return ReportModuleID
        End Select
    End Function

    Public ReadOnly Property DocumentType() As String Implements IReportSettings.DocumentType
        Get
            Return m_DocumentType
        End Get
    End Property

    Public Property Copies() As Integer Implements IReportSettings.Copies
        Get
            Return m_Copies
        End Get
        Set(ByVal Value As Integer)
            m_Copies = Value
        End Set
    End Property

    Public Property Collate() As Boolean Implements IReportSettings.Collate
        Get
            Return m_Collate
        End Get
        Set(ByVal Value As Boolean)
            m_Collate = Value
        End Set
    End Property

    Public Property PaperSource() As Integer Implements IReportSettings.PaperSource
        Get
            Return m_PaperSource
        End Get
        Set(ByVal Value As Integer)
            m_PaperSource = Value
        End Set
    End Property

    Public Property DefaultSource() As Integer Implements IReportSettings.DefaultSource
        Get
            Return m_DefaultSource
        End Get
        Set(ByVal Value As Integer)
            m_DefaultSource = Value
        End Set
    End Property

    Public Property Duplex() As Integer Implements IReportSettings.Duplex
        Get
            Return m_Duplex
        End Get
        Set(ByVal Value As Integer)
            m_Duplex = Value
        End Set
    End Property

    Public ReadOnly Property ReportPath() As String Implements IReportSettings.ReportPath
        Get
            Return m_ReportPath
        End Get
    End Property

    Public ReadOnly Property ReportFilename() As String Implements IReportSettings.ReportFilename
        Get
            Return m_ReportFileName
        End Get
    End Property

    Public ReadOnly Property PermissionGroup() As String
        Get
            Return m_PermissionGroup
        End Get
    End Property

    Public ReadOnly Property Permission() As String
        Get
            Return m_Permission
        End Get
    End Property

    Public ReadOnly Property LegacyCSVExport() As Boolean
        Get
            Return m_LegacyCSVExport
        End Get
    End Property

    ''' <summary>
    ''' Checks the license for this report's PermissionGroup through the session's Application.
    ''' </summary>
    Public Function CheckLicense() As Boolean
        Return CheckLicense(PermissionGroup)
    End Function

    ''' <summary>
    ''' Maps a permission group to its license option. "Dashboard" always passes because its own
    ''' group permissions govern access. Any other group, including an empty one, hits the empty
    ''' Case Else and returns the implicit Boolean default, False.
    ''' </summary>
    Public Shared Function CheckLicense(Application As Application, PermissionGroup As String) As Boolean

        Select Case PermissionGroup
            Case "CustomerInfo"
                CheckLicense = Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.CustomerInfo)
            Case "Dashboard"
                CheckLicense = True ' The Dashboard's group permissions take care of authorization, not the license
            Case "Inventory"
                CheckLicense = Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.Inventory)
            Case "OrderProcessing"
                CheckLicense = Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.OrderProcessing)
            Case "Purchasing"
                CheckLicense = Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.Purchasing)
            Case "JobMgmt"
                CheckLicense = Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.JobManagement)
            Case "Issue"
                CheckLicense = Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.Issues)
            Case "Shipping"
                CheckLicense = Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.Packaging)
            Case Else
        End Select

    End Function

    Private Function CheckLicense(ByVal PermissionGroup As String) As Boolean
        Return CheckLicense(Session.Application, PermissionGroup)
    End Function

    ''' <summary>
    ''' Searches the configured custom report directory before the company's report directory, so a
    ''' custom copy shadows the company copy. Returns the first existing path, or "" when neither
    ''' directory has the file.
    ''' </summary>
    Public Shared Function GetReportFilepath(ByVal Company As Company, ByVal ReportFilename As String) As String

        Dim customReportsDirectory As String = Company.CompanyConnectionInformation.Application.Configuration.GetCustomReportDirectory()
        Dim companyDirectory As String = Company.ReportDirectory

        Dim directoriesToTest As String() = New String() {customReportsDirectory, companyDirectory}
        For Each directory In directoriesToTest
            Dim potentialReportPath As String = IO.Path.Combine(directory, ReportFilename)
            If Common.FileExists(potentialReportPath) Then
                Return potentialReportPath
            End If
        Next directory

        Return ""

    End Function

    ''' <summary>
    ''' Filled only by InitByReportID; instances from NewByReportPath leave it Nothing.
    ''' </summary>
    Private m_ReportParameters As System.Data.DataTable
    Public ReadOnly Property ReportParameters() As System.Data.DataTable Implements IReportSettings.ReportParameters
        Get
            Return m_ReportParameters
        End Get
    End Property

    Public Property FromPage() As Integer Implements IReportSettings.FromPage
        Get
            Return m_FromPage
        End Get
        Set(ByVal value As Integer)
            m_FromPage = value
        End Set
    End Property

    Public Property ToPage() As Integer Implements IReportSettings.ToPage
        Get
            Return m_ToPage
        End Get
        Set(ByVal value As Integer)
            m_ToPage = value
        End Set
    End Property

    ''' <summary>
    ''' A non-Custom Kind is matched by RawKind first. Otherwise any non-Custom size with the same
    ''' dimensions in hundredths of an inch matches, even when Kind is standard. So an earlier entry
    ''' with equal dimensions can be returned before the entry whose RawKind matches.
    ''' </summary>
    Private Function GetPaperSize(ByVal Sizes As System.Drawing.Printing.PrinterSettings.PaperSizeCollection, ByVal Kind As Integer, ByVal WidthInTwips As Integer, ByVal HeightInTwips As Integer) As Drawing.Printing.PaperSize

        Dim Size As Drawing.Printing.PaperSize
        For Each Size In Sizes
            If Kind <> System.Drawing.Printing.PaperKind.Custom AndAlso Size.RawKind = Kind Then
                Return Size
            ElseIf Size.RawKind <> System.Drawing.Printing.PaperKind.Custom Then
                ' Twips to hundredths of an inch with truncating integer division: 12240 x 15840
                ' twips gives 12240*100\1440 = 850 and 15840*100\1440 = 1100, an 8.5 x 11 inch
                ' sheet.
                If Size.Width = (WidthInTwips * 100) \ 1440 AndAlso Size.Height = (HeightInTwips * 100) \ 1440 Then
                    Return Size
                End If
            End If
        Next

        ' With no match, a Custom kind gets a new user-defined size built from the stored
        ' dimensions. A standard kind the printer lacks yields Nothing, and the caller then keeps
        ' the printer's default paper.
        If Kind = System.Drawing.Printing.PaperKind.Custom Then
            Return New Drawing.Printing.PaperSize("User-defined", (WidthInTwips * 100) \ 1440, (HeightInTwips * 100) \ 1440)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the tray whose RawKind equals the stored kind, or Nothing so PrinterSetup leaves the
    ''' printer's default tray in place.
    ''' </summary>
    Private Function GetPaperSource(ByVal Sources As System.Drawing.Printing.PrinterSettings.PaperSourceCollection, ByVal Kind As Integer) As Drawing.Printing.PaperSource

        Dim Source As Drawing.Printing.PaperSource
        For Each Source In Sources
            If Source.RawKind = Kind Then
                Return Source
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Two sizes are equal only when kind, width and height all match.
    ''' </summary>
    Private Function PaperSizeEquals(ByVal A As Drawing.Printing.PaperSize, ByVal B As Drawing.Printing.PaperSize) As Boolean

        If A.RawKind <> B.RawKind Then Return False
        If A.Width <> B.Width Then Return False
        If A.Height <> B.Height Then Return False

        Return True

    End Function

    ''' <summary>
    ''' A Custom size is replaced by the first non-Custom entry with identical width and height, so
    ''' paper reported as Custom still records a standard kind. Nothing as input returns a result
    ''' with Nothing and zeros, and Kind 0 is what PrinterSetup tests to skip updating the paper
    ''' fields.
    ''' </summary>
    Public Shared Function GetPaperSize(ByVal PrinterPaperSize As System.Drawing.Printing.PaperSize, ByVal PaperSizes As System.Drawing.Printing.PrinterSettings.PaperSizeCollection) As PaperSizeResult

        Dim Result As New PaperSizeResult

        If PrinterPaperSize Is Nothing Then
            Return Result
        ElseIf PrinterPaperSize.RawKind = Drawing.Printing.PaperKind.Custom Then
            For Each Size As Drawing.Printing.PaperSize In PaperSizes
                If Size.Width = PrinterPaperSize.Width AndAlso Size.Height = PrinterPaperSize.Height AndAlso Size.RawKind <> Drawing.Printing.PaperKind.Custom Then
                    Result.PaperSize = Size
                    Result.Kind = Size.RawKind
                    Result.Width = Size.Width
                    Result.Height = Size.Height
                    Return Result
                End If
            Next
        End If

        Result.PaperSize = PrinterPaperSize
        Result.Kind = PrinterPaperSize.RawKind
        Result.Width = PrinterPaperSize.Width
        Result.Height = PrinterPaperSize.Height

        Return Result

    End Function

    ''' <summary>
    ''' Returns 0 when PrinterPaperSize is Nothing.
    ''' </summary>
    Public Shared Function GetPaperSizeKind(ByVal PrinterPaperSize As System.Drawing.Printing.PaperSize, ByVal PaperSizes As System.Drawing.Printing.PrinterSettings.PaperSizeCollection) As Integer
        Return GetPaperSize(PrinterPaperSize, PaperSizes).Kind
    End Function

    Public Class PaperSizeResult
        Public PaperSize As Drawing.Printing.PaperSize
        Public Kind As Integer
        Public Width As Integer
        Public Height As Integer
    End Class

    ''' <summary>
    ''' Wraps a raw window handle so PrintDialog.ShowDialog can take it as its owner window.
    ''' </summary>
    Private Class WindowHandle
        Implements IWin32Window

        Private m_Handle As IntPtr

        Public Sub New(ByVal Handle As IntPtr)
            m_Handle = Handle
        End Sub

        Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return m_Handle
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Seeds a PrintDialog from these settings, shows it, and copies the choices back only on OK.
    ''' On cancel it returns False and leaves every field unchanged.
    ''' </summary>
    <CLSCompliant(False)> Public Function PrinterSetup(Optional ByVal Handle As Integer = 0, Optional ByVal Report As ACCTivateAppInterfaces.IReport = Nothing) As Boolean

        Dim PrintDialog As New PrintDialog

        PrintDialog.AllowSomePages = True

        Dim RH As String

        ' The report's current Crystal printer is applied first and this object's PrinterName
        ' after it, so a stored assignment wins. Either name is used only if that printer is
        ' installed.
        If Not Report Is Nothing Then
            RH = CType(Report, Report).CrystalReport.PrintOptions.PrinterName
            If Not RH = "" Then
                If Not GetPrinterSettings(RH) Is Nothing Then PrintDialog.PrinterSettings.PrinterName = RH
            End If
        End If

        RH = PrinterName
        If Not RH = "" Then
            If Not GetPrinterSettings(RH) Is Nothing Then PrintDialog.PrinterSettings.PrinterName = RH
        End If

        PrintDialog.PrinterSettings.Collate = Collate
        PrintDialog.PrinterSettings.Copies = Copies

        ' Any value other than Simplex, Vertical or Horizontal, for example 0 from a null column,
        ' becomes Duplex.Default.
        Select Case Duplex
            Case Printing.Duplex.Simplex
                PrintDialog.PrinterSettings.Duplex = Printing.Duplex.Simplex
            Case Printing.Duplex.Vertical
                PrintDialog.PrinterSettings.Duplex = Printing.Duplex.Vertical
            Case Printing.Duplex.Horizontal
                PrintDialog.PrinterSettings.Duplex = Printing.Duplex.Horizontal
            Case Else
                PrintDialog.PrinterSettings.Duplex = Printing.Duplex.Default
        End Select

        PrintDialog.PrinterSettings.MinimumPage = 1

        ' FromPage 2 with ToPage 0 gives AllPages. The dialog is still preloaded with 2 and
        ' Math.Max(0, 1) = 1, so its page boxes are never below MinimumPage.
        If FromPage >= 1 AndAlso ToPage >= 1 Then
            PrintDialog.PrinterSettings.PrintRange = Printing.PrintRange.SomePages
        Else
            PrintDialog.PrinterSettings.PrintRange = Printing.PrintRange.AllPages
        End If

        PrintDialog.PrinterSettings.FromPage = Math.Max(FromPage, 1)
        PrintDialog.PrinterSettings.ToPage = Math.Max(ToPage, 1)

        Dim PaperSource As Printing.PaperSource
        Dim PaperSize As Printing.PaperSize = Nothing

        ' The tray comes from DefaultSource, which the printer assignment loads, not from the
        ' definition's PaperSource.
        PaperSource = GetPaperSource(PrintDialog.PrinterSettings.PaperSources, DefaultSource)
        If Not PaperSource Is Nothing Then PrintDialog.PrinterSettings.DefaultPageSettings.PaperSource = PaperSource

        ' The local PaperSize is always Nothing here, so the lookup runs whenever a kind is
        ' stored. A zero kind keeps the printer's default paper.
        If PaperSize Is Nothing AndAlso Me.PaperSize <> 0 Then
            PaperSize = GetPaperSize(PrintDialog.PrinterSettings.PaperSizes, Me.PaperSize, PaperWidthInTwips, PaperHeightInTwips)
        End If

        If Not PaperSize Is Nothing Then
            PrintDialog.PrinterSettings.DefaultPageSettings.PaperSize = PaperSize
        End If

        ' A PrintDocument copied field by field from the dialog's settings is attached, so the
        ' dialog also opens with the intended orientation.
        Dim PrintDocument As New Drawing.Printing.PrintDocument

        PrintDocument.PrinterSettings.PrinterName = PrintDialog.PrinterSettings.PrinterName
        PrintDocument.PrinterSettings.Collate = PrintDialog.PrinterSettings.Collate
        PrintDocument.PrinterSettings.Copies = PrintDialog.PrinterSettings.Copies
        PrintDocument.PrinterSettings.Duplex = PrintDialog.PrinterSettings.Duplex
        PrintDocument.PrinterSettings.MinimumPage = PrintDialog.PrinterSettings.MinimumPage
        PrintDocument.PrinterSettings.PrintRange = PrintDialog.PrinterSettings.PrintRange
        PrintDocument.PrinterSettings.FromPage = PrintDialog.PrinterSettings.FromPage
        PrintDocument.PrinterSettings.ToPage = PrintDialog.PrinterSettings.ToPage

        If Not PaperSource Is Nothing Then PrintDocument.PrinterSettings.DefaultPageSettings.PaperSource = PaperSource
        If Not PaperSize Is Nothing Then PrintDocument.PrinterSettings.DefaultPageSettings.PaperSize = PaperSize

        ' Orientation precedence: this object's explicit choice first, then the report's own
        ' orientation, then the printer's default.
        PrintDocument.DefaultPageSettings.Landscape = PrintDialog.PrinterSettings.DefaultPageSettings.Landscape

        If Landscape OrElse Portrait Then
            PrintDocument.DefaultPageSettings.Landscape = Landscape
        ElseIf Report IsNot Nothing AndAlso (Report.Landscape OrElse Report.Portrait) Then
            PrintDocument.DefaultPageSettings.Landscape = Report.Landscape
        End If

        PrintDialog.Document = PrintDocument

        Dim DialogResult As System.Windows.Forms.DialogResult
        Dim PrintSize As System.Drawing.Printing.PaperSize

        PrintSize = PrintDialog.PrinterSettings.DefaultPageSettings.PaperSize

        ' The Integer Handle converts to Boolean, so any nonzero value opens the dialog owned by
        ' that window.
        If Handle Then
            DialogResult = PrintDialog.ShowDialog(New WindowHandle(Handle))
        Else
            DialogResult = PrintDialog.ShowDialog
        End If

        If DialogResult = Windows.Forms.DialogResult.OK Then

            Dim PS As Drawing.Printing.PrinterSettings
            ' Settings are re-read by printer name, and the paper kind and dimensions come from
            ' that printer's default page settings.
            PS = GetPrinterSettings(PrintDialog.PrinterSettings.PrinterName)

            Dim PaperSizeWrapper As ReportSettings.PaperSizeResult
            PaperSizeWrapper = GetPaperSize(PS.DefaultPageSettings.PaperSize, PS.PaperSizes)

            ' A zero Kind from GetPaperSize leaves the previously stored paper size and dimensions
            ' untouched.
            If PaperSizeWrapper.Kind <> 0 Then
                Me.PaperSize = PaperSizeWrapper.Kind
                ' Hundredths of an inch back to twips: 850*1440\100 = 12240.
                Me.PaperWidthInTwips = (PaperSizeWrapper.Width * 1440) \ 100
                Me.PaperHeightInTwips = (PaperSizeWrapper.Height * 1440) \ 100
            End If

            Me.Collate = PrintDialog.PrinterSettings.Collate
            Me.Copies = PrintDialog.PrinterSettings.Copies
            Me.PrinterName = PrintDialog.PrinterSettings.PrinterName
            ' The chosen tray's RawKind goes into DefaultSource, the value GetPaperSource matches
            ' on the next call.
            Me.DefaultSource = PrintDialog.PrinterSettings.DefaultPageSettings.PaperSource.RawKind
            Me.Landscape = PrintDocument.DefaultPageSettings.Landscape
            Me.Portrait = Not PrintDocument.DefaultPageSettings.Landscape

            ' AllPages is stored as 0/0, so the next call presents the whole document again.
            Select Case PrintDialog.PrinterSettings.PrintRange

                Case Printing.PrintRange.AllPages
                    Me.FromPage = 0
                    Me.ToPage = 0

                Case Else
                    Me.FromPage = PrintDialog.PrinterSettings.FromPage
                    Me.ToPage = PrintDialog.PrinterSettings.ToPage

            End Select

            Return True

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A new PrinterSettings starts on the system default printer. Returns its name, or "" when it
    ''' is not the default or an exception occurs.
    ''' </summary>
    Public Shared ReadOnly Property DefaultPrinterName() As String
        Get
            Try
                Dim PS As New System.Drawing.Printing.PrinterSettings
                If PS.IsDefaultPrinter Then
                    Return PS.PrinterName
                End If
            Catch ex As Exception
            End Try
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Matches installed printers case-insensitively and returns settings named with the caller's
    ''' spelling. Returns Nothing when the printer is not installed, which PrinterSetup uses to skip
    ''' unknown printers.
    ''' </summary>
    Public Shared Function GetPrinterSettings(ByVal PrinterName As String) As Drawing.Printing.PrinterSettings

        For Each NextPrinterName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            If String.Equals(PrinterName, NextPrinterName, StringComparison.InvariantCultureIgnoreCase) Then
                Dim PrinterSettings As New Drawing.Printing.PrinterSettings
                PrinterSettings.PrinterName = PrinterName
                Return PrinterSettings
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Setting False leaves Portrait unchanged, so both flags can end up false.
    ''' </summary>
    Public Property Landscape() As Boolean Implements IReportSettings.Landscape
        Get
            Return m_Landscape
        End Get
        Set(ByVal Value As Boolean)
            m_Landscape = Value
            If Value Then m_Portrait = False
        End Set
    End Property

    Public Property Portrait() As Boolean Implements IReportSettings.Portrait
        Get
            Return m_Portrait
        End Get
        Set(ByVal Value As Boolean)
            m_Portrait = Value
            If Value Then m_Landscape = False
        End Set
    End Property

End Class
End Namespace
