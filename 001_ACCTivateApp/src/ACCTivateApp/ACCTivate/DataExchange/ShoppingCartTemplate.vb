' Keeps one import template in memory as a set of DataTables loaded from the tbImport* tables, and
' lets callers read and edit its source settings, options, value conversions, code conversions and
' SKU links through properties and methods on those rows. Every constructor ends in the Friend
' constructor, which stores the tables, builds the sorted DataViews used for lookups and either
' seeds a new template from a document's defaults or loads the Document for an existing one. Edits
' stay in the DataTables until Update writes them in one transaction, and ResetSource replaces
' whole groups of rows with the defaults for the current document and file type. Transform runs a
' two-step pipeline: ComputeXmlValues copies the input XML and adds a:Field elements whose values
' come from the template's match/select expressions. The stylesheet from CreateMappingXslt then
' turns those fields into an a:Envelope that follows the document's table tree.
Imports System.Collections.Generic
Imports System.Text
Imports System.Xml
Imports System.IO
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange
    ''' <summary>
    ''' Most members read or write row 0 of ImportTable or row 0 of the ImportSourceFileTable
    ''' default view, so they need those rows to exist; Description is the only property here that
    ''' checks the row count first.
    ''' </summary>
    Public Class ShoppingCartTemplate
        Implements IShoppingCartTemplate

        ''' <summary>
        ''' Each table is named after the SQL table it was read from, and Update and AcceptChanges
        ''' walk every table except ImpExpFileTypeTable. The constructors and Reload replace these
        ''' references, so any DataView built over the old tables must be rebuilt afterwards.
        ''' </summary>
        Public ImportTable, ImportSourceFileTable, ImportSourceFieldsTable, TemplateOptionsTable As DataTable
        Public ImportMapTable, ImportConversionTable, NamespaceTable, TableMapTable As DataTable
        Public CodeConversionTable, SkuTable As DataTable
        Public ImpExpFileTypeTable As DataTable

        ''' <summary>
        ''' These views are sorted, and Find, FindRow and FindRows match their key arrays against
        ''' the sort columns in order. For example, GetOption passes {OptionGroup, Option} to match
        ''' the "OptionGroup, Option" sort set in BuildViews.
        ''' </summary>
        Public TemplateOptionsByOptionGroupOption, ConversionsBySubdocumentIDFromValue, ConversionsBySubdocumentIDDestinationFromValue, ImpExpFileTypeByFileType, SkuByWebProductID, SkuBySKU As DataView

        ''' <summary>
        ''' Document is set only when a DocumentID is known, either from the seeding branch or from
        ''' an existing tbImport row. CreateMappingXslt, ValidateXpaths and SyncByTimestamp read
        ''' from it.
        ''' </summary>
        Public Document As ShoppingCartDocument

        ' If these are set, they will be pointing to the adobridge objects passed in the constructor
        Private ImportBridge, ImportSourceFileBridge, ImportSourceFieldsBridge, TemplateOptionsBridge, ImportMapBridge, ImportConversionBridge, NamespaceBridge, TableMapBridge, CodeConversionBridge, SkuBridge, ImpExpFileTypeBridge As AdoBridge

        ''' <summary>
        ''' Builds a new, unsaved template. Each "WHERE 1 = 0" query returns an empty table that
        ''' still has the column schema, and only the file types for DocumentID are loaded. Because
        ''' ImportTable starts empty, the Friend constructor takes its seeding branch when
        ''' DocumentID is not blank; with a blank DocumentID nothing is seeded and ImportTable stays
        ''' empty.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal TemplateID As String, ByVal DocumentID As String)
            Me.New(Session, TemplateID, DocumentID, Session.Connections.ReturnDataTable("SELECT * FROM tbImport WHERE 1 = 0", "tbImport", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportSourceFile WHERE 1 = 0", "tbImportSourceFile", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportSourceFields WHERE 1 = 0", "tbImportSourceFields", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportTemplateOptions WHERE 1 = 0", "tbImportTemplateOptions", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportMap WHERE 1 = 0", "tbImportMap", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportConversion WHERE 1 = 0", "tbImportConversion", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportNamespace WHERE 1 = 0", "tbImportNamespace", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportTable WHERE 1 = 0", "tbImportTable", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportCodeConversion WHERE 1 = 0", "tbImportCodeConversion", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportSku WHERE 1 = 0", "tbImportSku", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImpExpFileType WHERE DocumentID = '" + PrepLIKEString(DocumentID) + "'", "tbImpExpFileType", False))
        End Sub

        ''' <summary>
        ''' Loads an existing template by ID with one query per table, and reads only the file types
        ''' joined through the source-file row whose Source is '0'. Blank IDs are passed on, so the
        ''' Friend constructor skips seeding and reads DocumentID from the loaded row. The not-found
        ''' check runs after that constructor has finished.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal TemplateID As String)
            Me.New(Session, "", "", Session.Connections.ReturnDataTable("SELECT * FROM tbImport WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImport", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportSourceFile WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImportSourceFile", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportSourceFields WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImportSourceFields", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportTemplateOptions WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImportTemplateOptions", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportMap WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImportMap", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportConversion WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImportConversion", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportNamespace WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImportNamespace", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportTable WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImportTable", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportCodeConversion WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' ORDER BY AcctivateID, WebID", "tbImportCodeConversion", False), Session.Connections.ReturnDataTable("SELECT * FROM tbImportSku WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImportSku", False), Session.Connections.ReturnDataTable("SELECT ft.* FROM tbImport i INNER JOIN tbImportSourceFile isf ON isf.TemplateID = i.TemplateID AND isf.Source = '0' INNER JOIN tbImpExpFileType ft ON ft.DocumentID = i.DocumentID AND ft.FileType = isf.FileType WHERE i.TemplateID = '" + PrepLIKEString(TemplateID) + "'", "tbImpExpFileType", False))
            If Me.ImportTable.Rows.Count = 0 Then Throw New ACCTivateException("Import template '" + TemplateID + "' not found")
        End Sub

        ''' <summary>
        ''' Wraps each ADO recordset in an AdoBridge that shares the same RecordsetUtilities, then
        ''' hands the bridges to the next constructor, keeping the same table order.
        ''' </summary>
        <CLSCompliant(False)> Public Sub New(ByVal Session As Session, ByVal ImportRS As ADODB.Recordset, ByVal ImportSourceFileRS As ADODB.Recordset, ByVal ImportSourceFieldsRS As ADODB.Recordset, ByVal TemplateOptionsRS As ADODB.Recordset, ByVal ImportMapRS As ADODB.Recordset, ByVal ImportConversionRS As ADODB.Recordset, ByVal NamespaceRS As ADODB.Recordset, ByVal TableMapRS As ADODB.Recordset, ByVal CodeConversionRS As ADODB.Recordset, ByVal SkuRS As ADODB.Recordset, ByVal ImpExpFileTypeRS As ADODB.Recordset, ByVal RecordsetUtilities As IRecordsetUtilities)
            Me.New(Session, New AdoBridge(ImportRS, RecordsetUtilities), New AdoBridge(ImportSourceFileRS, RecordsetUtilities), New AdoBridge(ImportSourceFieldsRS, RecordsetUtilities), New AdoBridge(TemplateOptionsRS, RecordsetUtilities), New AdoBridge(ImportMapRS, RecordsetUtilities), New AdoBridge(ImportConversionRS, RecordsetUtilities), New AdoBridge(NamespaceRS, RecordsetUtilities), New AdoBridge(TableMapRS, RecordsetUtilities), New AdoBridge(CodeConversionRS, RecordsetUtilities), New AdoBridge(SkuRS, RecordsetUtilities), New AdoBridge(ImpExpFileTypeRS, RecordsetUtilities))
        End Sub

        ''' <summary>
        ''' Uses the DataTable of each bridge and then keeps the bridges themselves. VB requires the
        ''' Me.New call to come first, so the fields are assigned only after the tables and views
        ''' already exist. Blank IDs mean nothing is seeded.
        ''' </summary>
        <CLSCompliant(False)> Public Sub New(ByVal Session As Session, ByVal ImportBridge As AdoBridge, ByVal ImportSourceFileBridge As AdoBridge, ByVal ImportSourceFieldsBridge As AdoBridge, ByVal TemplateOptionsBridge As AdoBridge, ByVal ImportMapBridge As AdoBridge, ByVal ImportConversionBridge As AdoBridge, ByVal NamespaceBridge As AdoBridge, ByVal TableMapBridge As AdoBridge, ByVal CodeConversionBridge As AdoBridge, ByVal SkuBridge As AdoBridge, ByVal ImpExpFileTypeBridge As AdoBridge)
            Me.New(Session, "", "", ImportBridge.DataTable, ImportSourceFileBridge.DataTable, ImportSourceFieldsBridge.DataTable, TemplateOptionsBridge.DataTable, ImportMapBridge.DataTable, ImportConversionBridge.DataTable, NamespaceBridge.DataTable, TableMapBridge.DataTable, CodeConversionBridge.DataTable, SkuBridge.DataTable, ImpExpFileTypeBridge.DataTable)
            Me.ImportBridge = ImportBridge
            Me.ImportSourceFileBridge = ImportSourceFileBridge
            Me.ImportSourceFieldsBridge = ImportSourceFieldsBridge
            Me.TemplateOptionsBridge = TemplateOptionsBridge
            Me.ImportMapBridge = ImportMapBridge
            Me.ImportConversionBridge = ImportConversionBridge
            Me.NamespaceBridge = NamespaceBridge
            Me.TableMapBridge = TableMapBridge
            Me.CodeConversionBridge = CodeConversionBridge
            Me.SkuBridge = SkuBridge
            Me.ImpExpFileTypeBridge = ImpExpFileTypeBridge
        End Sub

        ''' <summary>
        ''' This constructor is the one every other constructor ends in. TemplateID and DocumentID
        ''' are used only to seed a brand-new template; an existing template takes its DocumentID
        ''' from the loaded tbImport row instead.
        ''' </summary>
        Friend Sub New(ByVal Session As Session, ByVal TemplateID As String, ByVal DocumentID As String, ByVal ImportTable As DataTable, ByVal ImportSourceFileTable As DataTable, ByVal ImportSourceFieldsTable As DataTable, ByVal TemplateOptionsTable As DataTable, ByVal ImportMapTable As DataTable, ByVal ImportConversionTable As DataTable, ByVal NamespaceTable As DataTable, ByVal TableMapTable As DataTable, ByVal CodeConversionTable As DataTable, ByVal SkuTable As DataTable, ByVal ImpExpFileTypeTable As DataTable)
            Me.ImportTable = ImportTable
            Me.ImportSourceFileTable = ImportSourceFileTable
            Me.ImportSourceFieldsTable = ImportSourceFieldsTable
            Me.TemplateOptionsTable = TemplateOptionsTable
            Me.ImportMapTable = ImportMapTable
            Me.ImportConversionTable = ImportConversionTable
            Me.NamespaceTable = NamespaceTable
            Me.TableMapTable = TableMapTable
            Me.CodeConversionTable = CodeConversionTable
            Me.SkuTable = SkuTable
            Me.ImpExpFileTypeTable = ImpExpFileTypeTable
            ' The views must exist before anything below runs. Views that use
            ' DataViewRowState.CurrentRows pick up rows added to their tables later, so the seeded
            ' options become visible to GetOption.
            BuildViews()

            ' Seeding runs only when no template row was loaded and a document was named. It adds
            ' exactly one tbImport row and one option row per document option.
            If Me.ImportTable.Rows.Count = 0 AndAlso DocumentID <> "" Then
                Document = New ShoppingCartDocument(Session, DocumentID)

                Dim t As DataTable, drNew As DataRow

                t = Document.ImpExpDocumentType
                ' Exactly one document-type row is required. Zero rows or duplicate rows both stop
                ' construction before anything is seeded.
                If t.Rows.Count <> 1 Then Throw New ACCTivateException("Import document type '" + DocumentID + "' not found.")

                ' The new template gets a fresh GUID, and its ID doubles as its name and
                ' description. The Add, Update and UpdateWithBlanks flags are copied from the
                ' document type's AllowInsert, AllowUpdateIgnoringBlanks and
                ' AllowUpdateIncludingBlanks.
                drNew = Me.ImportTable.NewRow
                drNew("GUIDTemplate") = Guid.NewGuid
                drNew("TemplateID") = TemplateID
                drNew("TemplateName") = TemplateID
                drNew("Description") = TemplateID
                drNew("DocumentID") = t.Rows(0)("DocumentID")
                drNew("Add") = t.Rows(0)("AllowInsert")
                drNew("Update") = t.Rows(0)("AllowUpdateIgnoringBlanks")
                drNew("UpdateWithBlanks") = t.Rows(0)("AllowUpdateIncludingBlanks")
                Me.ImportTable.Rows.Add(drNew)

                With Session.Connections
                    ' Every option defined for the document becomes a template option row whose
                    ' Value starts as the option's DefaultValue.
                    t = .ReturnDataTable("SELECT * FROM tbImportDocumentOptions WHERE DocumentID = '" + PrepLIKEString(DocumentID) + "'", "tbImportDocumentOptions", False)
                    Dim dr As DataRow
                    For Each dr In t.Rows
                        drNew = Me.TemplateOptionsTable.NewRow
                        drNew("TemplateID") = TemplateID
                        drNew("OptionGroup") = dr("OptionGroup")
                        drNew("Option") = dr("Option")
                        drNew("Value") = dr("DefaultValue")
                        Me.TemplateOptionsTable.Rows.Add(drNew)
                    Next
                End With
            ElseIf Me.ImportTable.Rows.Count > 0 AndAlso Me.DocumentID <> "" Then
                ' For a loaded template the Document comes from the stored DocumentID. If
                ' ImportTable is empty and no DocumentID was given, Document stays Nothing.
                Document = New ShoppingCartDocument(Session, Me.DocumentID)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the six sorted views over the current tables; Reload calls it after swapping
        ''' tables. The two conversion views differ only in whether Destination is part of the key.
        ''' Both differ from ConversionsByFromValue, which also keys on TemplateID.
        ''' </summary>
        Protected Sub BuildViews()
            Me.TemplateOptionsByOptionGroupOption = New DataView(Me.TemplateOptionsTable, "", "OptionGroup, Option", DataViewRowState.CurrentRows)
            Me.ConversionsBySubdocumentIDFromValue = New DataView(Me.ImportConversionTable, "", "SubdocumentID, FromValue", DataViewRowState.CurrentRows)
            Me.ConversionsBySubdocumentIDDestinationFromValue = New DataView(Me.ImportConversionTable, "", "SubdocumentID, Destination, FromValue", DataViewRowState.CurrentRows)
            Me.ImpExpFileTypeByFileType = New DataView(Me.ImpExpFileTypeTable, "", "FileType", DataViewRowState.CurrentRows)
            Me.SkuByWebProductID = New DataView(Me.SkuTable, "", "WebProductID", DataViewRowState.CurrentRows)
            Me.SkuBySKU = New DataView(Me.SkuTable, "", "SKU", DataViewRowState.CurrentRows)
        End Sub

        ''' <summary>
        ''' Unlike the TemplateID constructor, Load returns Nothing instead of throwing when the
        ''' template is missing. Because a row exists, the Friend constructor skips seeding and
        ''' loads the Document from the row's DocumentID.
        ''' </summary>
        Public Shared Function Load(ByVal Session As Session, ByVal TemplateID As String) As ShoppingCartTemplate
            Dim ds As DataSet = GetTemplateDataSet(Session, TemplateID)
            Dim dt As DataTable = ds.Tables("tbImport")
            Dim ImportSourceFileTable As DataTable = ds.Tables("tbImportSourceFile")
            Dim ImportSourceFieldsTable As DataTable = ds.Tables("tbImportSourceFields")
            Dim TemplateOptionsTable As DataTable = ds.Tables("tbImportTemplateOptions")
            Dim ImportMapTable As DataTable = ds.Tables("tbImportMap")
            Dim ImportConversionTable As DataTable = ds.Tables("tbImportConversion")
            Dim NamespaceTable As DataTable = ds.Tables("tbImportNamespace")
            Dim TableMapTable As DataTable = ds.Tables("tbImportTable")
            Dim CodeConversionTable As DataTable = ds.Tables("tbImportCodeConversion")
            Dim SkuTable As DataTable = ds.Tables("tbImportSku")
            Dim ImpExpFileTypeTable As DataTable = ds.Tables("tbImpExpFileType")

            If dt.Rows.Count = 0 Then Return Nothing
            Return New ShoppingCartTemplate(Session, CStr2(dt.Rows(0)("TemplateID")), CStr2(dt.Rows(0)("DocumentID")), dt, ImportSourceFileTable, ImportSourceFieldsTable, TemplateOptionsTable, ImportMapTable, ImportConversionTable, NamespaceTable, TableMapTable, CodeConversionTable, SkuTable, ImpExpFileTypeTable)
        End Function

        ''' <summary>
        ''' Sends all eleven SELECTs as one batch. ReturnDataSet pairs the result sets with the
        ''' names array by position, so the query order and the name order must stay in step. Here
        ''' SKUs are ordered by SKU and WebProductID, and the file-type rows are chosen through the
        ''' template's DocumentID subquery rather than through the source-file join.
        ''' </summary>
        Protected Shared Function GetTemplateDataSet(ByVal Session As Session, ByVal TemplateID As String) As DataSet
            Dim cmdText As String = _
                   "SELECT * FROM tbImport WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' " + _
                   "SELECT * FROM tbImportSourceFile WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' " + _
                   "SELECT * FROM tbImportSourceFields WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' " + _
                   "SELECT * FROM tbImportTemplateOptions WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' " + _
                   "SELECT * FROM tbImportMap WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' " + _
                   "SELECT * FROM tbImportConversion WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' " + _
                   "SELECT * FROM tbImportNamespace WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' " + _
                   "SELECT * FROM tbImportTable WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' " + _
                   "SELECT * FROM tbImportCodeConversion WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' ORDER BY AcctivateID, WebID " + _
                   "SELECT * FROM tbImportSku WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "' ORDER BY SKU, WebProductID " + _
                   "SELECT * FROM tbImpExpFileType WHERE DocumentID = (SELECT DocumentID FROM tbImport WHERE TemplateID = '" + PrepLIKEString(TemplateID) + "')"
            Return Session.Connections.ReturnDataSet(cmdText, New String() {"tbImport", "tbImportSourceFile", "tbImportSourceFields", "tbImportTemplateOptions", "tbImportMap", "tbImportConversion", "tbImportNamespace", "tbImportTable", "tbImportCodeConversion", "tbImportSku", "tbImpExpFileType"}, False)
        End Function

        ''' <summary>
        ''' Re-reads every table using the TemplateID held in memory before the swap. The lazily
        ''' built views are set to Nothing so they are rebuilt over the new tables on next use.
        ''' Document and the AdoBridge fields are left as they were.
        ''' </summary>
        Public Sub Reload(ByVal Session As Session)
            Dim ds As DataSet = GetTemplateDataSet(Session, Me.TemplateID)
            Me.ImportTable = ds.Tables("tbImport")
            Me.ImportSourceFileTable = ds.Tables("tbImportSourceFile")
            Me.ImportSourceFieldsTable = ds.Tables("tbImportSourceFields")
            Me.TemplateOptionsTable = ds.Tables("tbImportTemplateOptions")
            Me.ImportMapTable = ds.Tables("tbImportMap")
            Me.ImportConversionTable = ds.Tables("tbImportConversion")
            Me.NamespaceTable = ds.Tables("tbImportNamespace")
            Me.TableMapTable = ds.Tables("tbImportTable")
            Me.CodeConversionTable = ds.Tables("tbImportCodeConversion")
            Me.SkuTable = ds.Tables("tbImportSku")
            Me.ImpExpFileTypeTable = ds.Tables("tbImpExpFileType")
            Me.m_ConversionsByFromValue = Nothing
            Me.m_CodeConversionsByWebID = Nothing
            Me.BuildViews()
        End Sub

        ''' <summary>
        ''' Simply delegates to Reload, so it throws away all unsaved edits in every table, not only
        ''' shipping-related ones.
        ''' </summary>
        Public Sub ReloadShippingWorkstationChanges(ByVal Session As Session)
            Reload(Session)
        End Sub

        ''' <summary>
        ''' Turns the storefront address the user entered into the web-service address. When
        ''' Source/UseExactUrl is true, or when the file type's ExampleURL equals its ExpectedURL,
        ''' the input is returned unchanged. Otherwise the expected URL decides the new path, query
        ''' and fragment.
        ''' </summary>
        Private Function ConvertStorefrontUrlToWebserviceUrl(ByVal Url As String) As String
            If CBoolean(Me.GetOption("Source", "UseExactUrl"), False, False) Then Return Url

            Dim ImportExportType = LCase(Me.FileType)
            ' The lookup uses the lower-cased FileType against the view sorted on FileType; both
            ' columns are concatenated with "" so a null becomes an empty string.
            Dim ExampleURL As String = Me.ImpExpFileTypeByFileType.FindRow(ImportExportType).Value("ExampleURL") & ""
            Dim ExpectedURL As String = Me.ImpExpFileTypeByFileType.FindRow(ImportExportType).Value("ExpectedURL") & ""

            If ExampleURL <> ExpectedURL Then
                ' Both addresses must be absolute; the Uri constructor throws on relative or
                ' malformed text, for example a value typed without a scheme.
                Dim uriExpected As New Uri(ExpectedURL)
                Dim uriActual As New Uri(Url)

                Dim changeHost As Boolean
                Dim changeUrl As Boolean

                ' If this is the standard case of the bare domain name
                If uriActual.Query = "" AndAlso uriActual.Fragment = "" Then
                    ' A path of "/" gets the expected path outright. For the one named file type,
                    ' a longer path that does not already end with the expected path has the
                    ' expected path appended; the two flags can never both be set.
                    If uriActual.AbsolutePath = "/" Then
                        ' If there is no path, change the path no matter what it is
                        changeHost = True
                    ElseIf ImportExportType = "magento" Then
                        ' We want to change the URLs of old versions of Magento stores as well
                        If Not uriActual.AbsolutePath.EndsWith(uriExpected.AbsolutePath) Then changeUrl = True
                    End If
                End If

                If changeHost OrElse changeUrl Then
                    Dim newUrl As New UriBuilder(uriActual)

                    ' Upgrades to the expected scheme and port only when the actual URL is plain
                    ' http on port 80. An http URL on another port keeps its scheme and port.
                    If uriExpected.Scheme = "https" AndAlso uriActual.Scheme = "http" AndAlso uriActual.Port = 80 Then
                        newUrl.Scheme = uriExpected.Scheme
                        newUrl.Port = uriExpected.Port
                    End If

                    If changeHost Then newUrl.Path = uriExpected.AbsolutePath
                    ' Appends rather than replaces. For example, actual path "/store/" and
                    ' expected path "/api/x" become "/store" plus "/api/x", which gives
                    ' "/store/api/x".
                    If changeUrl Then newUrl.Path = StripRightSlash(uriActual.AbsolutePath) & uriExpected.AbsolutePath
                    newUrl.Query = uriExpected.Query
                    newUrl.Fragment = uriExpected.Fragment

                    Return newUrl.Uri.ToString
                End If
            End If

            Return Url
        End Function

        ''' <summary>
        ''' Removes at most one trailing slash, so "a//" becomes "a/". An empty string is returned
        ''' unchanged because Right of "" is "".
        ''' </summary>
        Private Function StripRightSlash(ByVal Value As String) As String
            If Right(Value, 1) = "/" Then
                Return Left(Value, Len(Value) - 1)
            Else
                Return Value
            End If
        End Function

        ''' <summary>
        ''' The getter trims FilePath and passes it through ConvertStorefrontUrlToWebserviceUrl,
        ''' while the setter stores the raw value, so reading back after a set can return a
        ''' different string. Both sides need at least one row in the source-file default view.
        ''' </summary>
        Public Property Url() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.Url
            Get
                Return ConvertStorefrontUrlToWebserviceUrl(Trim(Me.ImportSourceFileTable.DefaultView(0)("FilePath") & ""))
            End Get
            Set(ByVal Value As String)
                Me.ImportSourceFileTable.DefaultView(0)("FilePath") = Value
            End Set
        End Property

        Public Function AppendUrl(ByVal RelativeUri As String) As String
            Return CombineUris(Url, RelativeUri)
        End Function

        ''' <summary>
        ''' Adds a trailing slash when missing so that the base's last segment is kept as a
        ''' directory. For example, a base path ending in "/api" combined with "orders" resolves to
        ''' ".../api/orders"; without the slash, Uri resolution would replace "api". A RelativePath
        ''' that starts with "/" still replaces the whole path.
        ''' </summary>
        Public Shared Function CombineUris(ByVal BaseDirectory As String, ByVal RelativePath As String) As String
            Return New Uri(New Uri(BaseDirectory & If(Microsoft.VisualBasic.Right(BaseDirectory, 1) = "/", "", "/")), RelativePath).AbsoluteUri
        End Function


        Public ReadOnly Property FileType() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.FileType
            Get
                Return Trim(Me.ImportSourceFileTable.DefaultView(0)("FileType") & "")
            End Get
        End Property

        ''' <summary>
        ''' Looks up the ImpExpFileType row for the current FileType. DeleteImportSkipped treats a
        ''' Nothing result as "no capabilities".
        ''' </summary>
        Public ReadOnly Property FileTypeRow() As DataRow
            Get
                Return Me.ImpExpFileTypeByFileType.FindRow(Me.FileType)
            End Get
        End Property

        Public Property Username() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.Username
            Get
                Return Trim(Me.ImportSourceFileTable.DefaultView(0)("Username") & "")
            End Get
            Set(ByVal Value As String)
                Me.ImportSourceFileTable.DefaultView(0)("Username") = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored text is always the output of Common.EncryptPassword with the fixed key. The
        ''' getter decrypts with the same key and trims, so a password with leading or trailing
        ''' spaces does not come back unchanged.
        ''' </summary>
        Public Property Password() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.Password
            Get
                Return Trim(Common.DecryptPassword(Me.ImportSourceFileTable.DefaultView(0)("Password") & "", "PASSWORD_ENCRYPTION_KEY_PLACEHOLDER"))
            End Get
            Set(ByVal Value As String)
                Me.ImportSourceFileTable.DefaultView(0)("Password") = Common.EncryptPassword(Value, "PASSWORD_ENCRYPTION_KEY_PLACEHOLDER")
            End Set
        End Property

        ''' <summary>
        ''' Reads row 0 directly. The Friend constructor calls it only after checking that
        ''' ImportTable has rows.
        ''' </summary>
        Public ReadOnly Property DocumentID() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.DocumentID
            Get
                Return CStr2(Me.ImportTable.Rows(0)("DocumentID"))
            End Get
        End Property

        Public ReadOnly Property GUIDTemplate() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.GUIDTemplate
            Get
                Return ToStringGuid(Me.ImportTable.Rows(0)("GUIDTemplate"))
            End Get
        End Property

        ''' <summary>
        ''' Renaming rewrites TemplateID in every row of the ten template tables, including rows
        ''' marked for deletion only if they are still enumerated. ImpExpFileTypeTable is left alone
        ''' because it is keyed by DocumentID. Lookups such as FindConversion pass Me.TemplateID, so
        ''' they follow the new ID at once.
        ''' </summary>
        Public Property TemplateID() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.TemplateID
            Get
                Return Me.ImportTable.Rows(0)("TemplateID")
            End Get
            Set(ByVal Value As String)
                If Value <> Me.TemplateID Then
                    Dim dts() As DataTable = New DataTable() {Me.ImportTable, Me.ImportSourceFileTable, Me.ImportSourceFieldsTable, Me.TemplateOptionsTable, Me.ImportMapTable, Me.ImportConversionTable, Me.NamespaceTable, Me.TableMapTable, Me.CodeConversionTable, Me.SkuTable}
                    Dim dt As DataTable
                    For Each dt In dts
                        Dim dr As DataRow
                        For Each dr In dt.Rows
                            dr("TemplateID") = Value
                        Next
                    Next
                End If
            End Set
        End Property

        Public Property Active() As Boolean Implements ACCTivateAppInterfaces.IShoppingCartTemplate.Active
            Get
                ' A null Active column reads as False.
                Return FalseIfNull(Me.ImportTable.Rows(0)("Active"))
            End Get
            Set(ByVal Value As Boolean)
                Me.ImportTable.Rows(0)("Active") = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the decrypted form of the Source/EncryptionKeyEnc option. A missing option means
        ''' GetOption gives "", which is what gets decrypted.
        ''' </summary>
        Public ReadOnly Property CCEncryptionKey() As String
            Get
                Return Common.DecryptPassword(GetOption("Source", "EncryptionKeyEnc"), "PASSWORD_ENCRYPTION_KEY_PLACEHOLDER")
            End Get
        End Property

        ''' <summary>
        ''' Returns "" both when the option row is missing and when its Value is null or blank, so
        ''' callers cannot tell these cases apart. FindRows returns an empty array when nothing
        ''' matches, and UBound of that array is -1.
        ''' </summary>
        Public Function GetOption(ByVal OptionGroup As String, ByVal OptionName As String) As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.GetOption
            Dim drvs As DataRowView() = Me.TemplateOptionsByOptionGroupOption.FindRows(New String() {OptionGroup, OptionName})
            If Not drvs Is Nothing AndAlso Not UBound(drvs) < 0 Then Return drvs(0)("Value") & ""
            Return ""
        End Function

        ''' <summary>
        ''' Handles three cases. A missing row with a non-DBNull value adds a row. DBNull.Value
        ''' deletes the row if there is one, which is how ClearCodeConversionFlags resets
        ''' CodeImportDate. Any other value overwrites the first matching row. Nothing is not
        ''' DBNull, so an empty DateTime? passed as Object is stored through FormatOptionValue
        ''' instead of deleting the row.
        ''' </summary>
        Public Sub SetOption(ByVal OptionGroup As String, ByVal OptionName As String, ByVal Value As Object) Implements ACCTivateAppInterfaces.IShoppingCartTemplate.SetOption
            Dim drvs As DataRowView() = Me.TemplateOptionsByOptionGroupOption.FindRows(New String() {OptionGroup, OptionName})
            Dim dr As DataRow
            If (drvs Is Nothing OrElse UBound(drvs) < 0) AndAlso Not IsDBNull(Value) Then
                dr = Me.TemplateOptionsTable.NewRow
                dr("TemplateID") = Me.TemplateID
                dr("OptionGroup") = OptionGroup
                dr("Option") = OptionName
                dr("Value") = FormatOptionValue(Value)
                Me.TemplateOptionsTable.Rows.Add(dr)
            ElseIf IsDBNull(Value) Then
                If Not drvs Is Nothing AndAlso Not UBound(drvs) < 0 Then drvs(0).Delete()
            Else
                drvs(0)("Value") = FormatOptionValue(Value)
            End If
        End Sub

        ''' <summary>
        ''' Dates are stored in the "u" pattern through FormatOptionDate so ParseOptionDate can read
        ''' them back. A boxed DateTime? that has a value is boxed as a plain DateTime, so the first
        ''' TypeOf test already catches it.
        ''' </summary>
        Private Function FormatOptionValue(ByVal Value As Object) As String
            If TypeOf Value Is DateTime OrElse TypeOf Value Is DateTime? Then
                Return FormatOptionDate(Value)
            Else
                Return CStr2(Value)
            End If
        End Function

        Private m_ConversionsByFromValue As DataView

        ''' <summary>
        ''' Unlike the views made in BuildViews, this one is built on first use and includes
        ''' TemplateID in its key. Reload sets it back to Nothing so it is rebuilt over the new
        ''' table.
        ''' </summary>
        Public ReadOnly Property ConversionsByFromValue() As DataView
            Get
                If Me.m_ConversionsByFromValue Is Nothing Then
                    Me.m_ConversionsByFromValue = New DataView(Me.ImportConversionTable, "", "TemplateID, SubdocumentID, Destination, FromValue", DataViewRowState.CurrentRows)
                End If
                Return Me.m_ConversionsByFromValue
            End Get
        End Property

        Private m_CodeConversionsByWebID As DataView

        ''' <summary>
        ''' Built on first use over CodeConversionTable with key order TemplateID, Code, WebBaseID,
        ''' WebID. FindCodeConversion supplies its key in exactly that order.
        ''' </summary>
        Public ReadOnly Property CodeConversionsByWebID() As DataView
            Get
                If Me.m_CodeConversionsByWebID Is Nothing Then
                    Me.m_CodeConversionsByWebID = New DataView(Me.CodeConversionTable, "", "TemplateID, Code, WebBaseID, WebID", DataViewRowState.CurrentRows)
                End If
                Return Me.m_CodeConversionsByWebID
            End Get
        End Property

        ''' <summary>
        ''' Combines the current TemplateID with the three web-side keys; the code treats a Nothing
        ''' result as "no conversion".
        ''' </summary>
        Public Function FindCodeConversion(ByVal Code As String, ByVal WebBaseID As String, ByVal WebID As String) As DataRow
            Return Me.CodeConversionsByWebID.FindRow(New Object() {Me.TemplateID, Code, WebBaseID, WebID})
        End Function

        Public Function CodeConversionExists(ByVal Code As String, ByVal WebBaseID As String, ByVal WebID As String) As Boolean
            Return Not Me.FindCodeConversion(Code, WebBaseID, WebID) Is Nothing
        End Function

        Public Sub RemoveCodeConversion(ByVal Code As String, ByVal WebBaseID As String, ByVal WebID As String)
            Dim dr As DataRow = Me.FindCodeConversion(Code, WebBaseID, WebID)
            If Not dr Is Nothing Then dr.Delete()
        End Sub

        ''' <summary>
        ''' With Overwrite False an existing conversion is kept and nothing changes. Otherwise any
        ''' old row is deleted and a new one is added with a fresh GUID. A deleted row drops out of
        ''' the CurrentRows view, so later lookups find only the new row.
        ''' </summary>
        Public Sub SetCodeConversion(ByVal Code As String, ByVal WebBaseID As String, ByVal WebID As String, ByVal AcctivateBaseID As String, ByVal AcctivateID As String, ByVal Overwrite As Boolean) Implements ACCTivateAppInterfaces.IShoppingCartTemplate.SetCodeConversion
            If Overwrite OrElse Not Me.CodeConversionExists(Code, WebBaseID, WebID) Then
                Me.RemoveCodeConversion(Code, WebBaseID, WebID)
                Dim newRow As DataRow = Me.CodeConversionTable.NewRow()
                newRow("GUIDImportCodeConversion") = GetGUID()
                newRow("TemplateID") = TemplateID
                newRow("Code") = Code
                newRow("AcctivateBaseID") = AcctivateBaseID
                newRow("AcctivateID") = AcctivateID
                newRow("WebID") = WebID
                newRow("WebBaseID") = WebBaseID
                Me.CodeConversionTable.Rows.Add(newRow)
            End If
        End Sub

        ''' <summary>
        ''' Uses the lazily built view keyed on TemplateID, SubdocumentID, Destination and
        ''' FromValue, not the two conversion views from BuildViews.
        ''' </summary>
        Public Function FindConversion(ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String) As DataRow
            Return Me.ConversionsByFromValue.FindRow(New Object() {Me.TemplateID, SubdocumentID, Destination, FromValue})
        End Function

        Public Function ConversionExists(ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String) As Boolean
            Return Not Me.FindConversion(SubdocumentID, Destination, FromValue) Is Nothing
        End Function

        ''' <summary>
        ''' Reads ToValue from the row that FindConversion returns for the same three keys.
        ''' </summary>
        Public Function GetConversionToValue(ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String) As String
            Return CStr2(Me.FindConversion(SubdocumentID, Destination, FromValue).Value(Of String)("ToValue"))
        End Function

        Public Sub RemoveConversion(ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String)
            Dim dr As DataRow = Me.FindConversion(SubdocumentID, Destination, FromValue)
            If dr IsNot Nothing Then dr.Delete()
        End Sub

        ''' <summary>
        ''' Follows the same replace-or-keep pattern as SetCodeConversion, but sets no GUID column
        ''' on the new row.
        ''' </summary>
        Public Sub SetConversion(ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String, ByVal ToValue As String, ByVal Overwrite As Boolean)
            If Overwrite OrElse Not Me.ConversionExists(SubdocumentID, Destination, FromValue) Then
                Me.RemoveConversion(SubdocumentID, Destination, FromValue)
                Dim dr As DataRow = Me.ImportConversionTable.NewRow
                dr("TemplateID") = Me.TemplateID
                dr("SubdocumentID") = SubdocumentID
                dr("Destination") = Destination
                dr("FromValue") = FromValue
                dr("ToValue") = ToValue
                Me.ImportConversionTable.Rows.Add(dr)
            End If
        End Sub

        ''' <summary>
        ''' Codes are downloaded only when the connector implements IDownloadCodes and
        ''' Source/CodeImportDate is still blank. AddCodeConversions fills in that date after a run
        ''' that logs no new errors.
        ''' </summary>
        Private Function CodesNeedToBeDownloaded(ByVal Connector As ShoppingCartConnector) As Boolean
            Return TypeOf Connector Is IDownloadCodes AndAlso Me.GetOption("Source", "CodeImportDate") = ""
        End Function

        ''' <summary>
        ''' The interface form casts to ShoppingCartConnector, so a connector of another class
        ''' throws InvalidCastException here.
        ''' </summary>
        Private Function CodesNeedToBeDownloaded(ByVal Connector As IShoppingCartConnector) As Boolean Implements IShoppingCartTemplate.CodesNeedToBeDownloaded
            Return Me.CodesNeedToBeDownloaded(CType(Connector, ShoppingCartConnector))
        End Function

        ''' <summary>
        ''' Passing DBNull makes SetOption delete the CodeImportDate row, so the next
        ''' CodesNeedToBeDownloaded call returns True again.
        ''' </summary>
        Private Sub ClearCodeConversionFlags() Implements IShoppingCartTemplate.ClearCodeConversionFlags
            Me.SetOption("Source", "CodeImportDate", DBNull.Value)
        End Sub

        ''' <summary>
        ''' Runs only for connectors that implement IDownloadCodes. It loads this template's
        ''' tbImportCode rows, downloads the current codes, marks every old row deleted, builds
        ''' conversions and new code rows for carriers and then carrier services, and writes each
        ''' row through UpdateDatabase.
        ''' </summary>
        Public Sub AddCodeConversions(ByVal Connector As ShoppingCartConnector)
            If TypeOf Connector Is IDownloadCodes Then
                Connector.State.Log.LogNote("* Importing Codes", Log.EntryType.InformationNote, False, Nothing, False)

                ' The error count before the run is compared afterwards, so an error logged
                ' anywhere in this block, including an exception caught below, prevents
                ' CodeImportDate from being set.
                Dim initialErrorCount As Integer = Connector.State.Log.Errors.Count
                Try
                    Dim ImportCodeTable As DataTable = Connector.State.Session.Connections.ReturnDataTable("SELECT * FROM tbImportCode WHERE TemplateID = " & DBQuote(Connector.State.Template.TemplateID, True), "tbImportCode", False)

                    Dim Codes As List(Of Code) = CType(Connector, IDownloadCodes).DownloadCodes()

                    ' The loaded rows are gathered first and then deleted. Delete marks them as
                    ' Deleted rather than removing them, so they are still in Rows when the write
                    ' loop runs.
                    Dim OldRows As New List(Of DataRow)
                    Dim dr As DataRow
                    For Each dr In ImportCodeTable.Rows
                        OldRows.Add(dr)
                    Next
                    For Each dr In OldRows
                        dr.Delete()
                    Next

                    ' Carriers must be handled before carrier services, because each service looks
                    ' up its carrier's conversion through FindCodeConversion to get
                    ' AcctivateBaseID.
                    Me.AddCodeConversionsForCode(Connector, ImportCodeTable, Codes, "Carrier")
                    Me.AddCodeConversionsForCode(Connector, ImportCodeTable, Codes, "CarrierService")

                    For Each dr In ImportCodeTable.Rows
                        With New Tables.tbImportCodeDataRow(dr)
                            .UpdateDatabase(Connector.State.Session.Connections)
                        End With
                    Next
                Catch ex As Exception
                    ' Failures are logged and not rethrown, so the caller carries on. The log's
                    ' error count then blocks the CodeImportDate stamp.
                    Connector.State.Log.LogException(ex)
                End Try

                If initialErrorCount = Connector.State.Log.Errors.Count Then
                    ' This changes only the in-memory option; it reaches the database only through
                    ' Update or UpdateTemplateOption.
                    Me.SetOption("Source", "CodeImportDate", Me.FormatOptionDate(Now))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Handles only the downloaded codes whose CodeValue equals Code, ignoring case. Each one
        ''' gets a tbImportCode row, and a code conversion is added only when a company mapping is
        ''' found.
        ''' </summary>
        Private Sub AddCodeConversionsForCode(ByVal Connector As ShoppingCartConnector, ByVal ImportCode As DataTable, ByVal Codes As List(Of Code), ByVal Code As String)
            For Each c As Code In Codes
                If Not String.Equals(c.CodeValue, Code, StringComparison.InvariantCultureIgnoreCase) Then Continue For

                Dim AcctivateBaseID As String = ""
                Dim AcctivateID As String = ""

                ' Both branches try the description first and then the web ID. For example, a
                ' carrier whose description maps to nothing but whose ID maps to a known carrier
                ' still gets an AcctivateID.
                Select Case LCase(c.CodeValue)
                    Case "carrier"
                        ' Use magic mapping of carrier descriptions to standard carriers
                        AcctivateID = Connector.State.Session.Company.ConvertCarrier(c.Description, "")
                        ' If the code import sets numeric IDs, use magic mapping of carrier IDs to standard carriers
                        If AcctivateID = "" Then AcctivateID = Connector.State.Session.Company.ConvertCarrier(c.ID, "")
                    Case "carrierservice"
                        ' Look up the carrier ID previously set to use as the basis of
                        ' First Try the ID conversion
                        Dim drvs As DataRow = Me.FindCodeConversion("Carrier", "", c.BaseID)
                        ' Finds only carrier conversions stored with an empty WebBaseID, using the
                        ' service's BaseID as the carrier's WebID. If none is found,
                        ' AcctivateBaseID stays "".
                        If drvs IsNot Nothing Then AcctivateBaseID = CStr2(drvs("AcctivateID"))
                        ' Use magic mapping of carrier descriptions to standard carriers
                        AcctivateID = Connector.State.Session.Company.ConvertCarrierService(AcctivateBaseID, c.Description, "")
                        ' If the code import sets numeric IDs, use magic mapping of carrier IDs to standard carriers
                        If AcctivateID = "" Then AcctivateID = Connector.State.Session.Company.ConvertCarrierService(AcctivateBaseID, c.ID, "")
                End Select

                ' Overwrite is False, so a conversion that already exists for these web keys keeps
                ' its current mapping.
                If AcctivateID <> "" Then Me.SetCodeConversion(c.CodeValue, c.BaseID, c.ID, AcctivateBaseID, AcctivateID, False)

                ' The tbImportCode row is added whether or not a mapping was found, so every
                ' downloaded code of this kind is recorded.
                Dim drNew As DataRow = ImportCode.NewRow
                With New Tables.tbImportCodeDataRow(drNew)
                    .GUIDImportCode = GetGUID()
                    .TemplateID = Connector.State.Template.TemplateID
                    .Code = c.CodeValue
                    .WebBaseID = c.BaseID
                    .WebID = c.ID
                    .Description = c.Description
                End With
                ImportCode.Rows.Add(drNew)
            Next
        End Sub

        ''' <summary>
        ''' The interface form casts to ShoppingCartConnector, so a connector of another class
        ''' throws InvalidCastException.
        ''' </summary>
        Private Sub AddCodeConversions(ByVal Connector As IShoppingCartConnector) Implements IShoppingCartTemplate.AddCodeConversions
            Me.AddCodeConversions(CType(Connector, ShoppingCartConnector))
        End Sub

        ''' <summary>
        ''' Works as an upsert keyed by WebProductID. A known product has its SKU replaced, and an
        ''' unknown one gets a new row for this template. SkuBySKU reflects either change at once.
        ''' </summary>
        Public Sub AddSKU(ByVal SKU As String, ByVal WebProductID As String)
            Dim dr As DataRow = Me.SkuByWebProductID.FindRow(WebProductID)
            If dr IsNot Nothing Then
                dr("SKU") = SKU
            Else
                dr = Me.SkuTable.NewRow
                dr("TemplateID") = Me.TemplateID
                dr("SKU") = SKU
                dr("WebProductID") = WebProductID
                Me.SkuTable.Rows.Add(dr)
            End If
        End Sub

        ''' <summary>
        ''' Looks up the row by SKU through SkuBySKU and returns its WebProductID, with "" when that
        ''' value comes back as Nothing.
        ''' </summary>
        Public Function FindSKU(ByVal SKU As String) As String
            Dim dr As DataRow = Me.SkuBySKU.FindRow(SKU)
            Return If(dr.Value(Of String)("WebProductID"), "")
        End Function

        ''' <summary>
        ''' Builds one command per row from ten tables, starting with tbImport, and runs them
        ''' together through ExecuteADODotNetCommands. Commit is reached only if that call returns
        ''' without throwing. ImpExpFileTypeTable is not written, and row states are not accepted
        ''' here; AcceptChanges is a separate call.
        ''' </summary>
        Public Sub Update(ByVal Session As Session)
            Using tr As Transaction = Session.Connections.BeginTransaction()

                Dim cmds As New List(Of Data.SqlClient.SqlCommand)

                For Each dr As DataRow In Me.ImportTable.Rows
                    With New Tables.tbImportDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.ImportSourceFileTable.Rows
                    With New Tables.tbImportSourceFileDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.TemplateOptionsTable.Rows
                    With New Tables.tbImportTemplateOptionsDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.CodeConversionTable.Rows
                    With New Tables.tbImportCodeConversionDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.SkuTable.Rows
                    With New Tables.tbImportSkuDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.NamespaceTable.Rows
                    With New Tables.tbImportNamespaceDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.ImportSourceFieldsTable.Rows
                    With New Tables.tbImportSourceFieldsDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.ImportMapTable.Rows
                    With New Tables.tbImportMapDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.ImportConversionTable.Rows
                    With New Tables.tbImportConversionDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                For Each dr As DataRow In Me.TableMapTable.Rows
                    With New Tables.tbImportTableDataRow(dr)
                        cmds.Add(.GenerateUpdateStatement(False))
                    End With
                Next

                Session.Connections.ExecuteADODotNetCommands(cmds, True)

                tr.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' Wraps the option row found through the OptionGroup/Option view; callers check the result
        ''' for Nothing.
        ''' </summary>
        Protected Function FindTemplateOptionRow(ByVal OptionGroup As String, ByVal OptionName As String) As Tables.tbImportTemplateOptionsDataRow
            Return Tables.tbImportTemplateOptionsDataRow.FromDataRow(Me.TemplateOptionsByOptionGroupOption.FindRow(New String() {OptionGroup, OptionName}))
        End Function

        ''' <summary>
        ''' Writes a single option row without a full Update, which is useful for timestamps saved
        ''' during a run. AcceptChanges is optional, so the caller decides whether the row still
        ''' counts as changed.
        ''' </summary>
        Public Sub UpdateTemplateOption(ByVal Session As Session, ByVal OptionGroup As String, ByVal OptionName As String, ByVal AcceptChanges As Boolean)
            Dim dr As Tables.tbImportTemplateOptionsDataRow = Me.FindTemplateOptionRow(OptionGroup, OptionName)
            If dr IsNot Nothing Then
                dr.UpdateDatabase(Session.Connections)
                If AcceptChanges Then dr.AcceptChanges()
            End If
        End Sub

        Public Sub AcceptChangesTemplateOption(ByVal OptionGroup As String, ByVal OptionName As String)
            Dim dr As Tables.tbImportTemplateOptionsDataRow = Me.FindTemplateOptionRow(OptionGroup, OptionName)
            If dr IsNot Nothing Then dr.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Accepts changes on the same ten tables that Update writes. Afterwards deleted rows are
        ''' gone and added or modified rows become Unchanged.
        ''' </summary>
        Public Sub AcceptChanges()
            Me.ImportTable.AcceptChanges()
            Me.ImportSourceFileTable.AcceptChanges()
            Me.TemplateOptionsTable.AcceptChanges()
            Me.CodeConversionTable.AcceptChanges()
            Me.SkuTable.AcceptChanges()
            Me.NamespaceTable.AcceptChanges()
            Me.ImportSourceFieldsTable.AcceptChanges()
            Me.ImportMapTable.AcceptChanges()
            Me.ImportConversionTable.AcceptChanges()
            Me.TableMapTable.AcceptChanges()
        End Sub

        Private Sub Update(ByVal Session As ACCTivateAppInterfaces.ISession) Implements IShoppingCartTemplate.Update
            Me.Update(CType(Session, Session))
        End Sub

        ''' <summary>
        ''' Reads the Development/VerboseLogging option as a Boolean with False as the default.
        ''' </summary>
        Public ReadOnly Property WriteLog() As Boolean
            Get
                Return CBoolean(Me.GetOption("Development", "VerboseLogging"), False, False)
            End Get
        End Property

        ''' <summary>
        ''' Uses the "u" universal sortable pattern with the invariant culture, which
        ''' ParseOptionDate reads back. Dates in options therefore do not depend on the user's
        ''' regional settings.
        ''' </summary>
        Public Shared Function FormatOptionDate(ByVal Value As DateTime?) As String
            Return FormatDate(Value, "u", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Returns Nothing for blank text and for text that does not parse in the "u" pattern, so a
        ''' hand-edited option in another format reads as "no date".
        ''' </summary>
        Public Shared Function ParseOptionDate(ByVal Value As String) As DateTime?
            Value = Trim(Value)
            If Value <> "" Then
                Dim dt As DateTime
                If TryParseDate(Value, "u", Globalization.CultureInfo.InvariantCulture, dt) Then
                    Return dt
                End If
            End If
            Return Nothing
        End Function

        Public Function GetLastOrderTimestamp() As DateTime?
            Return ParseOptionDate(Me.GetOption("Source", "LastOrderTimestamp"))
        End Function

        Public Function GetLastSyncDateExact() As DateTime?
            Return ParseOptionDate(Me.GetOption("Sync", "LastSyncDate"))
        End Function

        ''' <summary>
        ''' Moves the stored sync date back one day, so the window starts a day earlier than the
        ''' last sync, and returns it as an Object through ToAdo. A missing date stays empty.
        ''' </summary>
        Public Function GetLastSyncDate() As Object
            Dim LastSyncDate As DateTime? = GetLastSyncDateExact()
            If LastSyncDate.HasValue Then LastSyncDate = DateAdd("d", -1, LastSyncDate.Value)
            Return LastSyncDate.ToAdo
        End Function

        Public Function GetLastReadyToShipUpdatedDateExact() As DateTime?
            Return ParseOptionDate(Me.GetOption("Orders", "LastReadyToShipUpdatedDate"))
        End Function

        ''' <summary>
        ''' Uses the same one-day step back as GetLastSyncDate but returns a DateTime? instead of an
        ''' Object.
        ''' </summary>
        Public Function GetLastReadyToShipUpdatedDate() As DateTime?
            Dim LastReadyToShipUpdatedDate As DateTime? = Me.GetLastReadyToShipUpdatedDateExact()
            If LastReadyToShipUpdatedDate.HasValue Then LastReadyToShipUpdatedDate = DateAdd("d", -1, LastReadyToShipUpdatedDate.Value)
            Return LastReadyToShipUpdatedDate
        End Function

        ''' <summary>
        ''' Reads Inventory/LastTransactionDate and also moves it back one day.
        ''' </summary>
        Public Function GetLastTransactionDate() As DateTime?
            Dim LastTransactionDate As DateTime? = ParseOptionDate(Me.GetOption("Inventory", "LastTransactionDate"))
            If LastTransactionDate.HasValue Then LastTransactionDate = DateAdd("d", -1, LastTransactionDate.Value)
            Return LastTransactionDate
        End Function

        ''' <summary>
        ''' The getter moves the stored time back 15 minutes. The subtraction is done in UTC and the
        ''' result converted back to local time, and a missing value stays Nothing. The setter
        ''' stores the value as given.
        ''' </summary>
        Public Property LastWebStoreProductUpdateDate() As DateTime? Implements IShoppingCartTemplate.LastWebStoreProductUpdateDate
            Get
                Dim ret As DateTime? = ParseOptionDate(GetOption("Source", "LastWebStoreProductUpdateDate"))
                If ret.HasValue Then
                    Dim ret2 As DateTime = ret.Value
                    ret2 = ret2.ToUniversalTime
                    ret2 = ret2.AddMinutes(-15)
                    ret = ret2.ToLocalTime
                End If

                Return ret
            End Get
            Set(ByVal Value As DateTime?)
                SetOption("Source", "LastWebStoreProductUpdateDate", Value)
            End Set
        End Property

        ''' <summary>
        ''' Localization/Locale wins when it is set. An unknown culture name makes the CultureInfo
        ''' constructor throw. With no locale, the "web" document uses the invariant culture and
        ''' every other document uses the current culture.
        ''' </summary>
        Public Overridable ReadOnly Property CultureInfo() As System.Globalization.CultureInfo
            Get
                Dim ret As String = Me.GetOption("Localization", "Locale")

                If ret = "" Then
                    If Me.DocumentID = "web" Then
                        Return System.Globalization.CultureInfo.InvariantCulture
                    Else
                        Return System.Globalization.CultureInfo.CurrentCulture
                    End If
                Else
                    Return New System.Globalization.CultureInfo(ret)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Builds the xmlns attributes, each with a leading space, for the namespace rows of one
        ''' subdocument, sorted by prefix. For example, prefix "p" with URI "u" gives xmlns:p="u".
        ''' The result is placed inside the xsl:stylesheet start tag so prefixes in the template's
        ''' expressions resolve.
        ''' </summary>
        Private Function GetNamespaceDefs(ByVal SubdocumentID As String) As String
            Dim S As New StringBuilder
            Dim drv As DataRowView, dr As DataRow
            For Each drv In New DataView(Me.NamespaceTable, "SubdocumentID = '" + PrepLIKEString(SubdocumentID) + "'", "Prefix", DataViewRowState.CurrentRows)
                dr = drv.Row
                S.Append(" xmlns:")
                S.Append(dr("Prefix"))
                S.Append("=""")
                S.Append(WebserviceUtilities.EscapeHTML(dr("URI")))
                S.Append("""")
            Next
            Return S.ToString
        End Function

        ''' <summary>
        ''' Replaces "-", space, "{" and "}" with "_", so "Order Line-{1}" becomes "Order_Line__1_".
        ''' Template names and parameter names both use this mapping, which keeps each call-template
        ''' name matching its target template.
        ''' </summary>
        Private Function ToParameterName(ByVal Name As String) As String
            Return Replace(Replace(Replace(Replace(Name, "-", "_"), " ", "_"), "{", "_"), "}", "_")
        End Function

        ''' <summary>
        ''' Writes one XSLT template for the document table numbered ParentTableNumber and then
        ''' recurses into its child tables; a DBNull number means the root template that matches
        ''' "/". ParentTables lists the ancestor table names from farthest to nearest, and each
        ''' becomes an xsl:param carrying that ancestor's context node.
        ''' </summary>
        Private Sub CreateMappingTemplate(ByVal Template As ShoppingCartTemplate, ByVal SubdocumentID As String, ByVal GrandparentXPath As String, ByVal ParentTables As List(Of String), ByVal ParentTableNumber As Object, ByVal DocumentTablesByTableNumber As DataView, ByVal DocumentTablesByParentTableNumber As DataView, ByVal DocumentColumnsByTable As DataView, ByVal Out As StringWriter)
            Dim ParentDocumentTable As DataRow
            Dim ParentXPath As String
            Dim ParentTableMap As DataRow()
            Dim TableXPath As String
            Dim GrandParentDepth As Integer
            ' Map rows are looked up by Destination, written as "Table.InternalName", and limited
            ' to this subdocument.
            Dim ImportMapByDestination As New DataView(Template.ImportMapTable, "SubdocumentID = '" + PrepLIKEString(SubdocumentID) + "'", "Destination", DataViewRowState.CurrentRows)

            ' For a real table, ParentXPath is the document table's output path, with "." standing
            ' for no wrapping element. TableXPath is the source-side XPath from the template's
            ' table map, with "." used when the table has no map row.
            If Not IsDBNull(ParentTableNumber) Then
                ParentDocumentTable = DocumentTablesByTableNumber(DocumentTablesByTableNumber.Find(ParentTableNumber)).Row
                ParentXPath = ParentDocumentTable("XPath") & ""
                If ParentXPath = "" Then ParentXPath = "."

                ParentTableMap = Template.TableMapTable.Select("SubdocumentID = '" + PrepLIKEString(SubdocumentID) + "' AND TableName = '" + PrepLIKEString(ParentDocumentTable("Table")) + "'")
                If ParentTableMap.Length > 0 Then
                    TableXPath = ParentTableMap(0)("XPath") & ""
                Else
                    TableXPath = "."
                End If
            Else
                ParentDocumentTable = Nothing
                ParentXPath = ""
                ParentTableMap = Nothing
                TableXPath = ""
            End If

            ' A blank TableXPath becomes "/..". The root node has no parent, so this selects
            ' nothing and a table mapped with an empty XPath produces no output.
            If TableXPath = "" Then TableXPath = "/.."

            ' Code to map from source xml to intermediate table structure
            Dim AllXPath() As String = SplitXPath(ParentXPath)
            ' code to reference the parent class from source xml
            Dim AllGrandXpath() As String = SplitXPath(GrandparentXPath)

            If ParentDocumentTable Is Nothing Then
                Out.WriteLine("  <xsl:template match=""/"">")
                Out.WriteLine("    <a:Envelope>")
            Else
                Out.WriteLine("  <xsl:template name=""" + WebserviceUtilities.EscapeHTML(ToParameterName(ParentDocumentTable("Table"))) + """>")
                Out.WriteLine("    <xsl:param name=""parent""/>")
                For Each ParentTable As String In ParentTables
                    Out.WriteLine("      <xsl:param name=""" + WebserviceUtilities.EscapeHTML(ToParameterName(ParentTable)) + """/>")
                Next
                ' we'll open the grandparent nodes so that certain built in xpath functions will work
                If GrandparentXPath = "" Then GrandParentDepth = 0 Else GrandParentDepth = UBound(AllGrandXpath) + 1
                Dim i As Integer
                For i = GrandParentDepth To UBound(AllXPath) - 1
                    Out.WriteLine("<a:" & AllXPath(i) & ">")
                Next
                ' The for-each repeats once per source node matched by TableXPath. When
                ' ParentXPath is not ".", each pass is wrapped in the last path piece as that
                ' table's element.
                Out.WriteLine("<xsl:for-each select=""" + WebserviceUtilities.EscapeHTML(TableXPath) + """>")
                If ParentXPath <> "." Then Out.WriteLine("<a:" & AllXPath(UBound(AllXPath)) & ">")
            End If

            ' The variable captures the current source node so child templates receive it both as
            ' "parent" and under this table's parameter name.
            Out.WriteLine("    <xsl:variable name=""context"" select="".""/>")

            Dim drvChildTableRV As DataRowView
            ' Each child call passes the current node as "parent", passes it again under this
            ' table's name (except at the root), and forwards every ancestor parameter unchanged.
            For Each drvChildTableRV In DocumentTablesByParentTableNumber.FindRows(ParentTableNumber)
                Dim drChildTable As DataRow = drvChildTableRV.Row
                Out.WriteLine("    <xsl:call-template name=""" + WebserviceUtilities.EscapeHTML(ToParameterName(drChildTable("Table"))) + """>")
                Out.WriteLine("      <xsl:with-param name=""parent"" select=""$context""/>")
                If ParentDocumentTable IsNot Nothing Then Out.WriteLine("      <xsl:with-param name=""" + WebserviceUtilities.EscapeHTML(ToParameterName(ParentDocumentTable("Table"))) + """ select=""$context""/>")
                For Each ParentTable As String In ParentTables
                    Out.WriteLine("      <xsl:with-param name=""" + WebserviceUtilities.EscapeHTML(ToParameterName(ParentTable)) + """ select=""$" + WebserviceUtilities.EscapeHTML(ToParameterName(ParentTable)) + """/>")
                Next
                Out.WriteLine("    </xsl:call-template>")
            Next

            Dim drvColumnRV As DataRowView
            If ParentDocumentTable IsNot Nothing Then
                ' Only columns that have a map row are written; unmapped columns produce no
                ' element. An InternalName starting with "_" becomes a CustomField, so "_Color"
                ' gives <a:CustomField Name='Color'>.
                For Each drvColumnRV In DocumentColumnsByTable.FindRows(ParentDocumentTable("Table"))
                    Dim drColumn As DataRow = drvColumnRV.Row
                    Dim ImportMapRows() As DataRowView = ImportMapByDestination.FindRows(drColumn("Table") & "." & drColumn("InternalName"))
                    If UBound(ImportMapRows) >= 0 Then
                        If Left(drColumn("InternalName"), 1) = "_" Then
                            Out.WriteLine("<a:CustomField Name='" & Mid(drColumn("InternalName"), 2) & "'>")
                        Else
                            Out.WriteLine("<a:" & drColumn("InternalName") & ">")
                        End If
                        ' The choose uses only the first map row. It first looks for an a:Field of
                        ' that SourceField name under the current node, then checks ancestors from
                        ' nearest to farthest, because the loop walks ParentTables backwards. If
                        ' no field is found the element is empty.
                        Out.Write("<xsl:choose>")
                        Out.Write("<xsl:when test="".//a:Field[@Name='" + WebserviceUtilities.EscapeHTML(ImportMapRows(0)("SourceField")) + "']/@Value"">")
                        Out.Write("<xsl:value-of select="".//a:Field[@Name='" + WebserviceUtilities.EscapeHTML(ImportMapRows(0)("SourceField")) + "']/@Value"" />")
                        Out.Write("</xsl:when>")
                        Dim i As Integer
                        For i = ParentTables.Count - 1 To 0 Step -1
                            Dim ParentTable As String = ParentTables(i)
                            Out.Write("<xsl:when test=""$" + ToParameterName(ParentTable) + "//a:Field[@Name='" + WebserviceUtilities.EscapeHTML(ImportMapRows(0)("SourceField")) + "']/@Value"">")
                            Out.Write("<xsl:value-of select=""$" + ToParameterName(ParentTable) + "//a:Field[@Name='" + WebserviceUtilities.EscapeHTML(ImportMapRows(0)("SourceField")) + "']/@Value"" />")
                            Out.Write("</xsl:when>")
                        Next
                        Out.Write("</xsl:choose>")
                        If Left(drColumn("InternalName"), 1) = "_" Then
                            Out.WriteLine("</a:CustomField>")
                        Else
                            Out.WriteLine("</a:" & drColumn("InternalName") & ">")
                        End If
                    End If
                Next
            End If

            ' Closes in reverse order of opening: the table element, the for-each, then the
            ' intermediate path pieces down to GrandParentDepth.
            If ParentDocumentTable Is Nothing Then
                Out.WriteLine("    </a:Envelope>")
            Else
                If ParentXPath <> "." Then Out.WriteLine("</a:" & AllXPath(UBound(AllXPath)) & ">")
                Out.WriteLine("</xsl:for-each>")
                ' close the grandparent nodes so that certain built in xpath functions will work
                Dim i As Integer
                For i = UBound(AllXPath) - 1 To GrandParentDepth Step -1
                    Out.WriteLine("</a:" & AllXPath(i) & ">")
                Next
            End If
            Out.WriteLine("  </xsl:template>")

            ' NewParentTables is the same list object as ParentTables, not a copy. This table is
            ' pushed before the children recurse and removed afterwards, so sibling calls see the
            ' same ancestor list. Each child's template is written after this one closes, so all
            ' templates end up as siblings in the stylesheet.
            Dim NewParentTables As List(Of String) = ParentTables
            If ParentDocumentTable IsNot Nothing Then NewParentTables.Add(ParentDocumentTable("Table"))

            For Each drvChildTable As DataRowView In DocumentTablesByParentTableNumber.FindRows(ParentTableNumber)
                Dim drChildTable As DataRow = drvChildTable.Row
                ' The current table's ParentXPath becomes the child's GrandparentXPath, which is
                ' what lets the child skip path pieces already opened by this table.
                CreateMappingTemplate(Template, SubdocumentID, ParentXPath, NewParentTables, drChildTable("TableNumber"), DocumentTablesByTableNumber, DocumentTablesByParentTableNumber, DocumentColumnsByTable, Out)
            Next

            If Not ParentDocumentTable Is Nothing Then NewParentTables.RemoveAt(NewParentTables.Count - 1)
        End Sub

        ''' <summary>
        ''' Needs Document to be set. Copies the subdocument's tables and columns into new tables
        ''' and indexes them by TableNumber, ParentTableNumber and Table. Starting from DBNull, the
        ''' first call finds the top-level tables, whose ParentTableNumber is null.
        ''' </summary>
        Public Function CreateMappingXslt(ByVal SubdocumentID As String) As String
            'Fill out the views of the tables
            '===================================

            Dim dTables As DataTable = New DataView(Me.Document.ImpExpDocumentTable, "SubdocumentID = '" + PrepLIKEString(SubdocumentID) + "'", "TableNumber", DataViewRowState.CurrentRows).ToTable
            Dim dvDocumentTablesByTableNumber As New DataView(dTables, "", "TableNumber", DataViewRowState.CurrentRows)
            Dim dvDocumentTablesByParentTableNumber As New DataView(dTables, "", "ParentTableNumber", DataViewRowState.CurrentRows)

            Dim dColumns As DataTable = New DataView(Me.Document.ImpExpDocumentColumn, "SubdocumentID = '" + PrepLIKEString(SubdocumentID) + "'", "InternalName", DataViewRowState.CurrentRows).ToTable
            Dim dvDocumentColumns As New DataView(dColumns, "", "Table", DataViewRowState.CurrentRows)

            Using out As New StringWriter

                out.WriteLine("<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""" + Me.GetNamespaceDefs(SubdocumentID) + ">")
                out.WriteLine("  <xsl:output method=""xml"" version=""1.0"" encoding=""UTF-8"" />")
                out.WriteLine("")

                CreateMappingTemplate(Me, SubdocumentID, "", New System.Collections.Generic.List(Of String), DBNull.Value, dvDocumentTablesByTableNumber, dvDocumentTablesByParentTableNumber, dvDocumentColumns, out)
                ' The empty template matching "*" ends the stylesheet, after every generated
                ' template has been written.
                out.WriteLine("  <xsl:template match=""*""/>")
                out.WriteLine("</xsl:stylesheet>")

                Return out.ToString
            End Using
        End Function

        ''' <summary>
        ''' Adds each namespace row of the subdocument that has both a prefix and a URI, sorted by
        ''' prefix; rows with either one blank are skipped.
        ''' </summary>
        Private Sub PopulateNamespaceManager(ByVal Subdocument As String, ByVal Mgr As System.Xml.XmlNamespaceManager)
            For Each drvNamespace As Object In New DataView(Me.NamespaceTable, "SubdocumentID = '" + PrepLIKEString(Subdocument) + "'", "Prefix", DataViewRowState.CurrentRows)
                If Not drvNamespace("Prefix") & "" = "" Then
                    If Not drvNamespace("URI") & "" = "" Then
                        Mgr.AddNamespace(drvNamespace("Prefix"), drvNamespace("URI"))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Wraps one XPath in a value-of so ValidateXpaths can check that it compiles and runs. The
        ''' expression is escaped because it sits inside an XML attribute.
        ''' </summary>
        Private Function SimpleSelect(ByVal SubdocumentID As String, ByVal SelectXpath As String) As String
            Dim S As New StringBuilder
            S.Append("<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""" + Me.GetNamespaceDefs(SubdocumentID) + ">")
            S.Append("  <xsl:output method=""xml"" version=""1.0"" encoding=""UTF-8"" />")
            S.Append("  <xsl:template match=""*"">")
            S.Append("    <xsl:value-of select=""" + WebserviceUtilities.EscapeHTML(SelectXpath) + """ />")
            S.Append("  </xsl:template>")
            S.Append("</xsl:stylesheet>")

            Return S.ToString
        End Function

        ''' <summary>
        ''' Wraps one expression as a template match pattern, which checks it against pattern syntax
        ''' rather than general XPath syntax.
        ''' </summary>
        Private Function SimpleMatch(ByVal SubdocumentID As String, ByVal MatchXpath As String) As String
            Dim S As New StringBuilder
            S.Append("<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""" + Me.GetNamespaceDefs(SubdocumentID) + ">")
            S.Append("  <xsl:output method=""xml"" version=""1.0"" encoding=""UTF-8"" />")
            S.Append("  <xsl:template match=""" + WebserviceUtilities.EscapeHTML(MatchXpath) + """ />")
            S.Append("</xsl:stylesheet>")

            Return S.ToString
        End Function

        ''' <summary>
        ''' Compiles each non-blank table XPath and each active field's Match and Select by running
        ''' them against "&lt;root&gt;&lt;/root&gt;". Every failure is collected with its message,
        ''' and an empty string means all expressions passed. Messages are joined with vbCrLf.
        ''' </summary>
        Public Function ValidateXpaths(ByVal Subdocument As String) As String
            Dim errors As New List(Of String)
            For Each drvTable As Object In New DataView(Me.TableMapTable, "SubdocumentID = '" + PrepLIKEString(Subdocument) + "'", "TableName", DataViewRowState.CurrentRows)
                If drvTable("XPath") & "" <> "" Then
                    Try
                        TransformXml("<root></root>", Me.SimpleSelect(Subdocument, drvTable("XPath") & ""))
                    Catch ex As Exception
                        errors.Add("The Xpath expression for table " + Me.Document.GetTableDescription(Subdocument, drvTable("TableName")) + " is invalid: " + ex.Message)
                    End Try
                End If
            Next
            For Each drvXmlValue As Object In New DataView(Me.ImportSourceFieldsTable, "SubdocumentID = '" + PrepLIKEString(Subdocument) + "'", "Name", DataViewRowState.CurrentRows)
                If FalseIfNull(drvXmlValue("Active")) Then
                    If drvXmlValue("Match") & "" <> "" Then
                        Try
                            TransformXml("<root></root>", Me.SimpleMatch(Subdocument, drvXmlValue("Match") & ""))
                        Catch ex As Exception
                            errors.Add("The match expression for the xml value named " & drvXmlValue("Name") & " in the " & Subdocument & " document is invalid: " & ex.Message)
                        End Try
                    End If
                    If drvXmlValue("Select") & "" <> "" Then
                        Try
                            TransformXml("<root></root>", Me.SimpleSelect(Subdocument, drvXmlValue("Select") & ""))
                        Catch ex As Exception
                            errors.Add("The select expression for the xml value named " & drvXmlValue("Name") & " in the " & Subdocument & " document is invalid: " & ex.Message)
                        End Try
                    End If
                End If
            Next
            Return Join(errors.ToArray, vbCrLf)
        End Function

        ''' <summary>
        ''' XsltSettings(True, True) allows the document() function and embedded script. The
        ''' extension object makes the CustomXPathFunctions methods callable under the schema
        ''' namespace. Input is read in fragment mode, so several top-level elements or text are
        ''' accepted.
        ''' </summary>
        Private Shared Function TransformXml(ByVal Input As String, ByVal Transform As String) As String
            Dim args As New System.Xml.Xsl.XsltArgumentList
            args.AddExtensionObject("http://www.acctivate.com/xmlschema/", New CustomXPathFunctions)
            Dim xslt As New System.Xml.Xsl.XslCompiledTransform()
            Dim Settings As New System.Xml.Xsl.XsltSettings(True, True)

            Using str As New StringReader(Transform)
                Using xr As XmlReader = XmlReader.Create(str)
                    xslt.Load(xr, Settings, Nothing)
                End Using
            End Using

            Using src As New StringReader(CStr2(Input))
                Dim xrsettings As New XmlReaderSettings()
                xrsettings.ConformanceLevel = ConformanceLevel.Fragment

                Using xr As XmlReader = XmlReader.Create(src, xrsettings)
                    Using str As New StringWriter()
                        Using xPathwriter As XmlWriter = New XmlTextWriter(str)
                            xslt.Transform(xr, args, xPathwriter)

                            Return str.ToString
                        End Using
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' ComputeXmlValues has to run first, because the generated stylesheet reads only the
        ''' a:Field elements it adds.
        ''' </summary>
        Public Function Transform(ByVal SubdocumentID As String, ByVal InputXml As String) As String
            Return TransformXml(ComputeXmlValues.Compute(Me, SubdocumentID, InputXml), CreateMappingXslt(SubdocumentID))
        End Function

        ''' <summary>
        ''' Copies source XML unchanged except that it drops comments and other non-text,
        ''' non-element nodes. After each element matched by an active field's Match expression, it
        ''' adds one a:Field child per field, holding the field's Select result.
        ''' </summary>
        Public Class ComputeXmlValues

            ''' <summary>
            ''' Matched elements are identified by their line and column in the input. Each distinct
            ''' Match expression is evaluated once, the matches are recorded by position, and then
            ''' XFormNode copies the document and looks up each element's position.
            ''' </summary>
            Public Shared Function Compute(ByVal Template As ShoppingCartTemplate, ByVal SubdocumentID As String, ByVal InputXML As String) As String
                Dim ReaderSettings As New XmlReaderSettings
                ReaderSettings.ConformanceLevel = ConformanceLevel.Fragment
                ' DTDs are rejected and whitespace is preserved, so text nodes are copied exactly.
                ' Reading through an XmlReader lets the XPathDocument keep line information for
                ' its nodes.
                ReaderSettings.DtdProcessing = DtdProcessing.Prohibit
                Dim Reader As XmlReader = XmlReader.Create(New StringReader(InputXML), ReaderSettings)
                Dim Doc As New XPath.XPathDocument(Reader, XmlSpace.Preserve)
                Dim Parser As New XPathParser(Doc)
                Dim Context As XPathCustomFunctionContext = XPathCustomFunctionContext.NewXPathContext()
                Dim TransformFunctions As CustomXPathTransformFunctions = XPathCustomFunctionContext.AddXsltFunctionsToXPathContext(Context)
                Parser.Namespaces = Context

                ' Every namespace row of the template is registered, not only those of this
                ' subdocument, so match and select expressions can use any defined prefix.
                For Each dr As DataRow In Template.NamespaceTable.Rows
                    Dim ns As New Tables.tbImportNamespaceDataRow(dr)
                    Parser.Namespaces.AddNamespace(ns.Prefix, ns.URI)
                Next

                Dim FieldsByMatch As New Dictionary(Of String, List(Of Tables.tbImportSourceFieldsDataRow))
                Dim Fields As DataTable = Template.ImportSourceFieldsTable
                For Each dr As DataRow In Fields.Rows
                    Dim Field As New Tables.tbImportSourceFieldsDataRow(dr)
                    ' Only active fields with both expressions filled in and the same
                    ' SubdocumentID, ignoring case, take part. Fields are grouped by their exact
                    ' Match text.
                    If Field.Active AndAlso Trim(Field.Match) <> "" AndAlso Trim(Field.Select) <> "" AndAlso LCase(Field.SubdocumentID) = LCase(SubdocumentID) Then
                        Dim Match As String = Field.Match
                        If Not FieldsByMatch.ContainsKey(Match) Then FieldsByMatch.Add(Match, New List(Of Tables.tbImportSourceFieldsDataRow))
                        FieldsByMatch(Match).Add(Field)
                    End If
                Next

                Dim Positions As New Dictionary(Of Tuple(Of Integer, Integer), List(Of Tables.tbImportSourceFieldsDataRow))
                For Each Match As String In FieldsByMatch.Keys
                    Dim Nodes As XPath.XPathNodeIterator = Nothing
                    Try
                        Nodes = Parser.Select(Match)
                    Catch ex As Exception
                        ' The error lists every field that shares the faulty Match. For example,
                        ' fields A and B give "xml values named A,B".
                        Throw New ACCTivateException("The match expression """ & Match & """ for the xml value" & If(FieldsByMatch(Match).Count > 1, "s", "") & " named " & Join(FieldsByMatch(Match).ToArray().Map(Function(X As Tables.tbImportSourceFieldsDataRow) X.Name), ",") & " in the " & FieldsByMatch(Match)(0).SubdocumentID & " document is invalid: " & ex.Message)
                    End Try
                    While Nodes.MoveNext
                        Dim LineInfo As IXmlLineInfo = CType(Nodes.Current, IXmlLineInfo)
                        ' Nodes without line information are skipped. When two different Match
                        ' expressions select the same element, both groups of fields are added to
                        ' that position.
                        If LineInfo.HasLineInfo Then
                            Dim Position As New Tuple(Of Integer, Integer)(LineInfo.LineNumber, LineInfo.LinePosition)
                            If Not Positions.ContainsKey(Position) Then Positions.Add(Position, New List(Of Tables.tbImportSourceFieldsDataRow))
                            Positions(Position).AddRange(FieldsByMatch(Match))
                        End If
                    End While
                Next

                Dim Output As New StringBuilder
                Dim WriterSettings As New XmlWriterSettings
                WriterSettings.ConformanceLevel = ConformanceLevel.Fragment
                Dim Writer As XmlWriter = XmlWriter.Create(Output, WriterSettings)
                Dim Names As New NameTable
                Dim NamespaceMgr As New XmlNamespaceManager(Names)
                ' Registering "a" first means the a:Field elements written later come out with
                ' that prefix.
                NamespaceMgr.AddNamespace("a", "http://www.acctivate.com/xmlschema/")
                Dim OurWriter As New OurXmlWriter(Writer, NamespaceMgr)
                ' Each node directly under the document root is treated as top level, which
                ' matters for fragments with several top-level elements.
                Dim Nav As XPath.XPathNavigator = Parser.Nav.Clone
                Nav.MoveToRoot()
                If Nav.MoveToFirstChild Then
                    Do
                        XFormNode(Parser, Nav, TransformFunctions, OurWriter, Positions, True)
                    Loop While Nav.MoveToNext
                End If
                ' The XmlWriter buffers into the StringBuilder, so Flush must run before the
                ' output is read.
                OurWriter.Flush()
                Return Output.ToString
            End Function

            ''' <summary>
            ''' Copies one node recursively. An element is written with its namespaces, its
            ''' attributes and then its children, and a:Field elements for any matches on the
            ''' element are added last, just before it closes. Text and whitespace are copied, and
            ''' everything else is dropped.
            ''' </summary>
            Protected Shared Sub XFormNode(ByVal Parser As XPathParser, ByVal Node As System.Xml.XPath.XPathNavigator, ByVal XPathTransformFunctions As CustomXPathTransformFunctions, ByVal Writer As OurXmlWriter, ByVal Positions As Dictionary(Of Tuple(Of Integer, Integer), List(Of Tables.tbImportSourceFieldsDataRow)), ByVal IsTopLevel As Boolean)
                Select Case Node.NodeType
                    Case XPath.XPathNodeType.Element
                        Writer.WriteStartElement(Node.NamespaceURI, Node.LocalName)

                        Dim Attribute As System.Xml.XPath.XPathNavigator

                        ' Add namespace declarations
                        Dim Attributes As System.Xml.XPath.XPathNavigator = Node.Clone
                        ' Walks every namespace in scope on the source element. WriteNamespace
                        ' skips any URI the output writer already has a prefix for, so each
                        ' namespace is declared only once on the way down.
                        If Attributes.MoveToFirstNamespace Then
                            Do
                                Writer.WriteNamespace(Attributes.Value)
                            Loop While Attributes.MoveToNextNamespace
                        End If

                        ' On each top-level element every prefix in the manager except "xml" is
                        ' declared. The a:Field elements and any later fragment can then rely on
                        ' those declarations.
                        If IsTopLevel Then
                            ' Guarantee that once we get to the LinkProductToList fragment (which can contain many of the same element
                            ' type), which is NOT under the root, the namespaces will be defined when the top fragment is selected
                            For Each Prefix As String In Writer.NamespaceMgr.GetNamespacesInScope(XmlNamespaceScope.All).Keys
                                If Prefix <> "xml" Then Writer.WriteNamespace(Prefix, Writer.NamespaceMgr.LookupNamespace(Prefix))
                            Next
                        End If

                        ' Copy all other attributes
                        Attribute = Node.Clone
                        If Attribute.MoveToFirstAttribute Then
                            Do
                                ' Each attribute's namespace is turned into a prefix by the
                                ' generator, and attributes with no namespace get the empty
                                ' prefix.
                                Writer.WriteAttribute(Attribute.NamespaceURI, Attribute.LocalName, Attribute.Value)
                            Loop While Attribute.MoveToNextAttribute
                        End If

                        Dim Child As System.Xml.XPath.XPathNavigator = Node.Clone
                        If Child.MoveToFirstChild Then
                            Do
                                XFormNode(Parser, Child, XPathTransformFunctions, Writer, Positions, False)
                            Loop While Child.MoveToNext
                        End If

                        Dim LineInfo As IXmlLineInfo = CType(Node, IXmlLineInfo)
                        If LineInfo.HasLineInfo Then
                            Dim Position As New Tuple(Of Integer, Integer)(LineInfo.LineNumber, LineInfo.LinePosition)
                            If Positions.ContainsKey(Position) Then
                                ' CurrentValue is set to the matched element so that custom
                                ' functions inside Select expressions can refer to it.
                                XPathTransformFunctions.CurrentValue = Node.Select(".")

                                Dim FieldRows As List(Of Tables.tbImportSourceFieldsDataRow) = Positions(Position)
                                For Each Import As Tables.tbImportSourceFieldsDataRow In FieldRows
                                    If Import.Active Then
                                        Dim Value As String
                                        Try
                                            Value = Parser.GetXPathValue(Node, Import.Select)
                                        Catch ex As Exception
                                            ' For XPath errors the inner exception's message is
                                            ' used when there is one, since it usually names the
                                            ' actual problem.
                                            If TypeOf ex Is XPath.XPathException Then
                                                If ex.InnerException IsNot Nothing Then ex = ex.InnerException
                                            End If
                                            Throw New ACCTivateException("The select expression """ + Import.Select + """ for the xml value named " + Import.Name + " in the " + Import.SubdocumentID + " document is invalid: " + ex.Message)
                                        End Try
                                        Writer.WriteStartElement("http://www.acctivate.com/xmlschema/", "Field")
                                        Writer.WriteAttribute("", "Name", Import.Name)
                                        Writer.WriteAttribute("", "Value", Value)
                                        Writer.WriteEndElement()
                                    End If
                                Next
                            End If
                        End If

                        Writer.WriteEndElement()
                    Case XPath.XPathNodeType.Text, XPath.XPathNodeType.SignificantWhitespace, XPath.XPathNodeType.Whitespace
                        Writer.WriteValue(Node.Value)
                    Case Else
                        ' Don't copy other stuff like comments
                End Select
            End Sub

            ''' <summary>
            ''' Keeps the namespace manager's scopes in step with the open elements. Prefixes that
            ''' the generator registers inside an element are dropped when WriteEndElement pops the
            ''' scope.
            ''' </summary>
            Public Class OurXmlWriter
                Protected m_Writer As System.Xml.XmlWriter
                Protected m_NamespaceMgr As System.Xml.XmlNamespaceManager
                Protected m_Root As Boolean = True
                Protected m_PrefixGenerator As ShoppingCartTemplate.ComputeXmlValues.NamespacePrefixGenerator

                Public Sub New(ByVal Writer As XmlWriter, ByVal NamespaceMgr As XmlNamespaceManager)
                    Me.m_Writer = Writer
                    Me.m_NamespaceMgr = NamespaceMgr
                    Me.m_PrefixGenerator = New ShoppingCartTemplate.ComputeXmlValues.NamespacePrefixGenerator(NamespaceMgr)
                End Sub

                Public ReadOnly Property PrefixGenerator() As ShoppingCartTemplate.ComputeXmlValues.NamespacePrefixGenerator
                    Get
                        Return Me.m_PrefixGenerator
                    End Get
                End Property

                Public ReadOnly Property NamespaceMgr() As XmlNamespaceManager
                    Get
                        Return Me.m_NamespaceMgr
                    End Get
                End Property

                Public Sub WriteStartElement(ByVal NamespaceURI As String, ByVal Name As String)
                    Me.m_NamespaceMgr.PushScope()
                    ' XmlWriter chooses the element's prefix from its own in-scope declarations
                    ' and declares one if it has none. This method only pushes the manager scope.
                    Me.m_Writer.WriteStartElement(Name, NamespaceURI)
                End Sub

                Public Sub WriteNamespace(ByVal Prefix As String, ByVal NamespaceURI As String)
                    ' Declares the namespace only when the writer has no prefix for the URI yet.
                    ' The source prefix is tried first, and the generator falls back to a
                    ' generated one if that prefix is taken.
                    If Me.m_Writer.LookupPrefix(NamespaceURI) = "" Then Me.m_Writer.WriteAttributeString("xmlns", Me.m_PrefixGenerator.ToPrefix(Prefix, NamespaceURI), Nothing, NamespaceURI)
                End Sub

                Public Sub WriteNamespace(ByVal NamespaceURI As String)
                    If Me.m_Writer.LookupPrefix(NamespaceURI) = "" Then Me.m_Writer.WriteAttributeString("xmlns", Me.m_PrefixGenerator.ToPrefix(NamespaceURI), Nothing, NamespaceURI)
                End Sub

                Public Sub WriteAttribute(ByVal NamespaceURI As String, ByVal Name As String, ByVal Value As String)
                    ' The prefix comes from the generator, so an attribute in a namespace that has
                    ' no declaration yet is given a new prefix in the manager.
                    Me.m_Writer.WriteAttributeString(Me.m_PrefixGenerator.ToPrefix(NamespaceURI), Name, Nothing, Value)
                End Sub

                Public Sub WriteValue(ByVal Value As String)
                    Me.m_Writer.WriteValue(Value)
                End Sub

                ''' <summary>
                ''' The element is closed before the scope is popped, so prefixes declared on it
                ''' stay valid for its own end tag.
                ''' </summary>
                Public Sub WriteEndElement()
                    Me.m_Writer.WriteEndElement()
                    Me.m_NamespaceMgr.PopScope()
                End Sub

                Public Sub Flush()
                    Me.m_Writer.Flush()
                End Sub
            End Class

            ''' <summary>
            ''' Returns the existing prefix for a URI, otherwise the requested prefix if it is free,
            ''' otherwise "ns1", "ns2" and so on. The counter never resets, so generated names are
            ''' unique per generator.
            ''' </summary>
            Public Class NamespacePrefixGenerator
                Protected m_NamespaceIndex As Integer
                Protected m_NamespaceManager As System.Xml.XmlNamespaceManager

                Public Sub New(ByVal NamespaceManager As XmlNamespaceManager)
                    Me.m_NamespaceManager = NamespaceManager
                End Sub

                ''' <summary>
                ''' LookupPrefix returns Nothing for an unknown URI, which here means False.
                ''' </summary>
                Public Function Exists(ByVal InNamespace As String) As Boolean
                    Return Not Me.m_NamespaceManager.LookupPrefix(InNamespace) Is Nothing
                End Function

                Public Function ToPrefix(ByVal NamespaceURI As String) As String
                    Return ToPrefix("", NamespaceURI)
                End Function

                Public Function ToPrefix(ByVal Prefix As String, ByVal NamespaceURI As String) As String
                    ' An empty URI means "no namespace" and gets the empty prefix.
                    If NamespaceURI = "" Then
                        Return ""
                    End If

                    Dim CheckPrefix As String = Me.m_NamespaceManager.LookupPrefix(NamespaceURI)
                    If CheckPrefix IsNot Nothing Then
                        Return CheckPrefix
                    End If

                    CheckPrefix = Prefix
                    ' VB treats Nothing as equal to "", so an unbound prefix ends the loop. For
                    ' example, with "ns1" already taken and no requested prefix, the counter goes
                    ' to 1 and then 2, and "ns2" is returned.
                    While CheckPrefix = "" OrElse Me.m_NamespaceManager.LookupNamespace(CheckPrefix) <> ""
                        Me.m_NamespaceIndex += 1
                        CheckPrefix = "ns" & Me.m_NamespaceIndex
                    End While

                    Me.m_NamespaceManager.AddNamespace(CheckPrefix, NamespaceURI)

                    Return CheckPrefix
                End Function
            End Class

        End Class

        ''' <summary>
        ''' Unlike the other ImportTable properties, this one checks the row count first, so it
        ''' reads "" and ignores writes on an empty template.
        ''' </summary>
        Public Property Description() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.Description
            Get
                If Me.ImportTable.Rows.Count > 0 Then
                    Return CStr2(Me.ImportTable.Rows(0).Value("Description"))
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                If Me.ImportTable.Rows.Count > 0 Then
                    Me.ImportTable.Rows(0)("Description") = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Ensures there is a source-file row. A non-blank FileType must exist in ImpExpFileType,
        ''' and its stored spelling replaces the argument. Changing the type, compared without
        ''' regard to case, rewrites the row with Source 0 and the type's ExampleURL, then resets
        ''' every default group.
        ''' </summary>
        Public Sub SetSource(ByVal Session As Session, ByVal FileType As String)
            Dim InsertingRow As Boolean = False
            Dim ResetSource As Boolean = False

            Dim drFile As DataRow
            If Me.ImportSourceFileTable.Rows.Count = 0 Then
                drFile = Me.ImportSourceFileTable.NewRow
                InsertingRow = True
            Else
                drFile = Me.ImportSourceFileTable.Rows(0)
            End If

            Dim file As New Tables.tbImportSourceFileDataRow(drFile)

            Dim drType As DataRow = Me.ImpExpFileTypeByFileType.FindRow(FileType)
            Dim ExampleURL As String = ""

            If FileType <> "" Then
                ' A blank FileType is allowed and skips this check, so the type is cleared and the
                ' path becomes "".
                If drType Is Nothing Then Throw New ACCTivateException("Unknown file type '" + FileType + "'")

                FileType = CStr2(drType("FileType"))
                ExampleURL = CStr2(drType("ExampleURL"))
            End If

            If LCase(FileType) <> LCase(file.FileType) Then
                ResetSource = True

                file.TemplateID = Me.TemplateID
                file.Source = 0
                file.FileType = FileType
                file.FilePath = ExampleURL
            End If

            ' The new row is added before ResetSource runs, because ResetSource reads FileType and
            ' sets Url through DefaultView(0).
            If InsertingRow Then Me.ImportSourceFileTable.Rows.Add(drFile)
            If ResetSource Then Me.ResetSource(Session, True, True, True, True, True)
        End Sub

        Private Sub SetSource(ByVal Session As ACCTivateAppInterfaces.ISession, ByVal FileType As String) Implements IShoppingCartTemplate.SetSource
            Me.SetSource(CType(Session, Session), FileType)
        End Sub

        ''' <summary>
        ''' Fetches the defaults for the current DocumentID and FileType in one batch, each row
        ''' stamped with this TemplateID. For each group selected by a flag, the template's rows are
        ''' deleted and the defaults copied in. Options come from the document's options that apply
        ''' to this file type or to all types, with a file-type default overriding the document
        ''' default through COALESCE.
        ''' </summary>
        Public Sub ResetSource(ByVal Session As Session, ByVal ResetURL As Boolean, ByVal ResetXmlValues As Boolean, ByVal ResetOptions As Boolean, ByVal ResetMapping As Boolean, ByVal ResetConversions As Boolean)
            Dim cmds As String = _
            " DECLARE @TemplateID VARCHAR(MAX) DECLARE @DocumentID VARCHAR(MAX) DECLARE @FileType VARCHAR(MAX) SELECT @TemplateID = '" + PrepLIKEString(Me.TemplateID) + "' SELECT @DocumentID = '" + PrepLIKEString(Me.DocumentID) + "' SELECT @FileType = '" + PrepLIKEString(Me.FileType) + "'" + _
            " SELECT @TemplateID AS TemplateID, 0 AS Source, * FROM tbImportDefaultNamespace WHERE DocumentID = @DocumentID AND FileType = @FileType" + _
            " SELECT @TemplateID AS TemplateID, 0 AS Source, * FROM tbImportDefaultTable WHERE DocumentID = @DocumentID AND FileType = @FileType" + _
            " SELECT @TemplateID AS TemplateID, 0 AS Source, * FROM tbImportDefaultSourceFields WHERE DocumentID = @DocumentID AND FileType = @FileType" + _
            " SELECT @TemplateID AS TemplateID, ft.DocumentID, ft.FileType, doc.[OptionGroup], doc.[Option], doc.[Description], doc.[DataType], COALESCE(dft.[DefaultValue], doc.[DefaultValue]) AS [Value], doc.Advanced FROM tbImpExpFileType ft INNER JOIN tbImportDocumentOptions doc ON doc.DocumentID = ft.DocumentID AND (doc.FileType = ft.FileType OR COALESCE(doc.FileType, '') = '') LEFT OUTER JOIN tbImportDefaultOptions dft ON dft.DocumentID = ft.DocumentID AND dft.FileType = ft.FileType AND dft.[Option] = doc.[Option] AND dft.[OptionGroup] = doc.[OptionGroup] WHERE ft.DocumentID = @DocumentID AND ft.FileType = @FileType" + _
            " SELECT @TemplateID AS TemplateID, 0 AS Source, * FROM tbImportDefaultMap WHERE DocumentID = @DocumentID AND FileType = @FileType" + _
            " SELECT @TemplateID AS TemplateID, * FROM tbImportDefaultConversion WHERE DocumentID = @DocumentID AND FileType = @FileType"

            ' The six names must follow the order of the SELECTs in the batch; the DECLARE and SET
            ' statements return no result sets.
            Dim ds As DataSet = Session.Connections.ReturnDataSet(cmds, New String() {"tbImportDefaultNamespace", "tbImportDefaultTable", "tbImportDefaultSourceFields", "tbImportDefaultOptions", "tbImportDefaultMap", "tbImportDefaultConversion"}, False)

            Dim dtNamespaces As DataTable = ds.Tables("tbImportDefaultNamespace")
            Dim dtTables As DataTable = ds.Tables("tbImportDefaultTable")
            Dim dtXmlValues As DataTable = ds.Tables("tbImportDefaultSourceFields")
            Dim dtOptions As DataTable = ds.Tables("tbImportDefaultOptions")
            Dim dtMap As DataTable = ds.Tables("tbImportDefaultMap")
            Dim dtConversions As DataTable = ds.Tables("tbImportDefaultConversion")

            Dim TemplateIDClause As String = "TemplateID = '" + PrepLIKEString(Me.TemplateID) + "'"

            ' The views are limited to this template's current rows, so DeleteAll marks only its
            ' own rows deleted before the defaults are copied in.
            Dim dvNamespaces As New DataView(Me.NamespaceTable, TemplateIDClause, "", DataViewRowState.CurrentRows)
            Dim dvTables As New DataView(Me.TableMapTable, TemplateIDClause, "", DataViewRowState.CurrentRows)
            Dim dvXmlValues As New DataView(Me.ImportSourceFieldsTable, TemplateIDClause, "", DataViewRowState.CurrentRows)
            Dim dvOptions As New DataView(Me.TemplateOptionsTable, TemplateIDClause, "", DataViewRowState.CurrentRows)
            Dim dvMap As New DataView(Me.ImportMapTable, TemplateIDClause, "", DataViewRowState.CurrentRows)
            Dim dvConversions As New DataView(Me.ImportConversionTable, TemplateIDClause, "", DataViewRowState.CurrentRows)

            ' Delete all rows from views of destination, and copy rows from defaults to destination views
            If ResetURL Then
                ' The URL is reset only when the current file type has a row; otherwise it is left
                ' unchanged.
                Dim dr As DataRow = Me.ImpExpFileTypeByFileType.FindRow(Me.FileType)
                If dr IsNot Nothing Then Me.Url = CStr2(dr("ExampleURL"))
            End If

            If ResetXmlValues Then
                dvNamespaces.DeleteAll()
                dvNamespaces.Table.CopyFrom(dtNamespaces)

                dvTables.DeleteAll()
                dvTables.Table.CopyFrom(dtTables)
                Dim dr As DataRow
                ' Null table XPaths are set to "". CreateMappingTemplate turns a blank XPath into
                ' "/..", so such tables produce no output until they are mapped.
                For Each dr In dvTables.Table.Select("", "", DataViewRowState.CurrentRows)
                    If IsDBNull(dr("XPath")) Then dr("XPath") = ""
                Next

                dvXmlValues.DeleteAll()
                dvXmlValues.Table.CopyFrom(dtXmlValues)
            End If

            If ResetOptions Then
                dvOptions.DeleteAll()
                dvOptions.Table.CopyFrom(dtOptions)

                ' Only when the defaults include LastOrderTimestamp is it stamped with the current
                ' UTC time in the "s" pattern plus "Z", for example the shape
                ' yyyy-MM-ddTHH:mm:ssZ.
                If Me.TemplateOptionsByOptionGroupOption.Find(New Object() {"Source", "LastOrderTimestamp"}) >= 0 Then Me.SetOption("Source", "LastOrderTimestamp", FormatDate(DateTime.UtcNow, "s", Globalization.CultureInfo.InvariantCulture) & "Z")
            End If

            If ResetMapping Then
                dvMap.DeleteAll()
                dvMap.Table.CopyFrom(dtMap)
            End If

            If ResetConversions Then
                dvConversions.DeleteAll()
                dvConversions.Table.CopyFrom(dtConversions)
            End If
        End Sub

        Private Sub ResetSource(ByVal Session As ACCTivateAppInterfaces.ISession, ByVal ResetURL As Boolean, ByVal ResetXmlValues As Boolean, ByVal ResetOptions As Boolean, ByVal ResetMapping As Boolean, ByVal ResetConversions As Boolean) Implements IShoppingCartTemplate.ResetSource
            Me.ResetSource(CType(Session, Session), ResetURL, ResetXmlValues, ResetOptions, ResetMapping, ResetConversions)
        End Sub

        ''' <summary>
        ''' Opens its own session from the user, runs the same reset and disposes the session when
        ''' done.
        ''' </summary>
        Private Sub ResetSource2(ByVal User As IUser, ByVal ResetURL As Boolean, ByVal ResetXmlValues As Boolean, ByVal ResetOptions As Boolean, ByVal ResetMapping As Boolean, ByVal ResetConversions As Boolean) Implements IShoppingCartTemplate.ResetSource2

            Using Session As Session = CType(User, User).OpenSession(15)

                Me.ResetSource(Session, ResetURL, ResetXmlValues, ResetOptions, ResetMapping, ResetConversions)
            End Using
        End Sub

        ''' <summary>
        ''' Builds a unique name under the temp folder from the timestamp in "s" format with ":"
        ''' replaced by "-", the template ID with reserved characters stripped, and a new GUID. It
        ''' only returns the path and does not create the directory.
        ''' </summary>
        Public Function GenerateTempDirectory(ByVal Timestamp As Date) As String
            Return IO.Path.GetTempPath() & "\" & Replace(Timestamp.ToString("s"), ":", "-") & "-" & StripReservedCharsFromFilename(Me.TemplateID) & "-" & GetGUID()
        End Function

        ''' <summary>
        ''' Deletes this template's skipped order records (DocumentType "O") that match the web's
        ''' internal order ID. The values are sent as SQL parameters.
        ''' </summary>
        Public Sub DeleteImportSkippedByWebOrderID(ByVal Session As Session, ByVal WebOrderID As String)
            Dim cmd As New System.Data.SqlClient.SqlCommand

            cmd.CommandText = "DELETE FROM tbImportSkipped WHERE GUIDTemplate = @GUIDTemplate AND DocumentType = @DocumentType AND WebInternalId = @WebInternalId"
            cmd.Parameters.Add("@GUIDTemplate", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(Me.GUIDTemplate)
            cmd.Parameters.Add("@DocumentType", SqlDbType.VarChar).Value = "O"
            cmd.Parameters.Add("@WebInternalId", SqlDbType.VarChar).Value = WebOrderID

            Session.Connections.ExecuteADODotNetCommand(cmd)
        End Sub

        ''' <summary>
        ''' Same as the ID version but matches on the web order number held in WebId.
        ''' </summary>
        Public Sub DeleteImportSkippedByWebOrderNumber(ByVal Session As Session, ByVal WebOrderNumber As String)
            Dim cmd As New System.Data.SqlClient.SqlCommand

            cmd.CommandText = "DELETE FROM tbImportSkipped WHERE GUIDTemplate = @GUIDTemplate AND DocumentType = @DocumentType AND WebId = @WebId"
            cmd.Parameters.Add("@GUIDTemplate", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(Me.GUIDTemplate)
            cmd.Parameters.Add("@DocumentType", SqlDbType.VarChar).Value = "O"
            cmd.Parameters.Add("@WebId", SqlDbType.VarChar).Value = WebOrderNumber

            Session.Connections.ExecuteADODotNetCommand(cmd)
        End Sub

        ' We need to know what kind of web service this store uses
        Public Sub DeleteImportSkipped(ByVal Session As Session, ByVal WebOrderNumber As String, ByVal WebOrderID As String)
            Dim drft As DataRow = Me.FileTypeRow()
            ' Order-number ranges take priority over order IDs. When the file type is unknown or
            ' supports neither, nothing is deleted.
            If drft IsNot Nothing AndAlso drft("SupportsOrderNumberRanges") Then
                Me.DeleteImportSkippedByWebOrderNumber(Session, WebOrderNumber)
            ElseIf drft IsNot Nothing AndAlso drft("SupportsOrderIds") Then
                Me.DeleteImportSkippedByWebOrderID(Session, WebOrderID)
            End If
        End Sub

        ''' <summary>
        ''' Reads and writes Source/LastOrder as text, trimmed on read.
        ''' </summary>
        Public Property LastOrderNumber() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.LastOrderNumber
            Get
                Return Trim(Me.GetOption("Source", "LastOrder"))
            End Get
            Set(ByVal Value As String)
                Me.SetOption("Source", "LastOrder", Value)
            End Set
        End Property

        Public Property LastOrderTimestamp() As String Implements ACCTivateAppInterfaces.IShoppingCartTemplate.LastOrderTimestamp
            Get
                Return Trim(Me.GetOption("Source", "LastOrderTimestamp"))
            End Get
            Set(ByVal Value As String)
                Me.SetOption("Source", "LastOrderTimestamp", Value)
            End Set
        End Property

        ''' <summary>
        ''' True when the document defines a Source/LastOrderTimestamp option for this file type.
        ''' Find returns -1 when that key is absent.
        ''' </summary>
        Public ReadOnly Property SyncByTimestamp() As Boolean Implements IShoppingCartTemplate.SyncByTimestamp
            Get
                Return Me.Document.ImportDocumentOptionsByFiletypeOptionGroupOption.Find(New Object() {Me.FileType, "Source", "LastOrderTimestamp"}) <> -1
            End Get
        End Property

    End Class
End Namespace
