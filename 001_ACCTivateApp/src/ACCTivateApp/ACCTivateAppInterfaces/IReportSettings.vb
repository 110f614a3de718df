Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Writable print settings (printer, paper, copies, collation, duplex, page range, orientation)
	''' sit beside read-only identity fields such as ReportID, the module names, DocumentType, the
	''' report path and filename, and the owning Session.
	''' </summary>
	Public Interface IReportSettings
		ReadOnly Property FileModified As Boolean
		ReadOnly Property Session As ISession
		Property DriverName As String
		Property PrinterName As String
		Property PortName As String
		Property PaperSize As Integer
		Property ReportTitle As String
		ReadOnly Property ReportID As String
		''' <summary>
		''' Module is a Visual Basic keyword, so the property name is bracketed.
		''' </summary>
		ReadOnly Property [Module] As String
		ReadOnly Property SubModule As String
		ReadOnly Property ModuleName As String
		ReadOnly Property DocumentType As String
		Property Copies As Integer
		Property Collate As Boolean
		Property PaperSource As Integer
		Property DefaultSource As Integer
		Property Duplex As Integer
		ReadOnly Property ReportPath As String
		ReadOnly Property ReportFilename As String
		''' <summary>
		''' Parameters come back as a System.Data.DataTable rather than as IRptParameter objects.
		''' </summary>
		ReadOnly Property ReportParameters As System.Data.DataTable
		Property FromPage As Integer
		Property ToPage As Integer
		''' <summary>
		''' Landscape and Portrait are both settable, and nothing in this interface ties one to the
		''' other.
		''' </summary>
		Property Landscape As Boolean
		Property Portrait As Boolean
	End Interface
End Namespace
