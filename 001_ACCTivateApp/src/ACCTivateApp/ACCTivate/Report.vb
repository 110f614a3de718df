' Loads a Crystal Reports document for a report, points its database tables at the session's
' company data, turns user criteria and parameter values into a record selection formula and
' parameter values, and then previews, prints or exports it. Construction through
' InitByReportSettings loads the file or takes a given document, rewires the table connections and
' keeps a copy of the report's own selection formula. Callers then set Criteria, SelectionFormula,
' AsOfDate or parameter values. Init, run by PrepareForPreview, PrintReport and Export, rebuilds
' the formula from that copy and writes stored, criteria-based and company-based values into the
' parameter fields. Print and export retry a "No error." COM exception up to five times and turn
' known failures into readable exceptions; Close or Dispose releases the document.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.Shared
Imports System.IO.Compression
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' Implements IReport through private members that forward to the public ones, so interface
    ''' callers get the interface types while direct callers get the concrete Rpt* types and Crystal
    ''' enums.
    ''' </summary>
    Public Class Report
        Implements IReport
        Implements IDisposable

        ''' <summary>
        ''' Holds the Session, file path, printer, copy, page-range and orientation settings and the
        ''' ReportParameters table that GetCriteriaSelectionFormula walks. The Session property
        ''' reads through this field, so it must be assigned before anything touches Session.
        ''' </summary>
        Private m_ReportSettings As ReportSettings
        ''' <summary>
        ''' Built from the loaded document; holds the values given through SetParameter, which Init
        ''' copies into the matching parameter fields of the document.
        ''' </summary>
        Private m_Parameters As RptParameters

        ''' <summary>
        ''' User criteria keyed by field name. After InitByReportSettings it is never Nothing unless
        ''' a caller assigns Nothing through the Criteria property; it is read by
        ''' GetCriteriaSelectionFormula and by the "@" branch of SetParameters.
        ''' </summary>
        Private m_Criteria As RptCriteria
        ''' <summary>
        ''' Extra formula text from the caller, AND-ed last by Init; a blank value is dropped by
        ''' ComposeFormula.
        ''' </summary>
        Private m_SelectionFormula As String
        ''' <summary>
        ''' Readable summary of the criteria, written by GetCriteriaSelectionFormula and placed in
        ''' the "_selections" parameter; it reflects the criteria only as of the last Init.
        ''' </summary>
        Private m_CriteriaSelectionText As String
        ''' <summary>
        ''' The record selection formula as the document had it on load. Init always composes from
        ''' this copy, so running Init several times (preview, then print) never nests earlier
        ''' results inside the new formula.
        ''' </summary>
        Private m_OriginalSelectionFormula As String
        ''' <summary>
        ''' Starts as Today and is replaced by Append when a criterion row has the type "As Of";
        ''' SetParameters writes it into the "_asofdate" parameter.
        ''' </summary>
        Private m_AsOfDate As Date

        ''' <summary>
        ''' The Crystal document; either loaded in InitByReportSettings or supplied by the caller,
        ''' and Nothing after Close.
        ''' </summary>
        Private CrystalRep As ReportDocument

        ''' <summary>
        ''' Type names compared against the "Type" column of the ReportParameters rows in Append:
        ''' "Date" and "As Of" become Crystal Date(...) literals, the text and identifier types are
        ''' quoted, and anything else (Integer, Float, Single, Boolean) is written as a raw number.
        ''' ParameterValueKindToString returns some of the same names for Crystal parameter kinds.
        ''' </summary>
        Public Const TYPE_DATE As String = "Date"
        Public Const TYPE_INTEGER As String = "Integer"
        Public Const TYPE_FLOAT As String = "Float"
        Public Const TYPE_SINGLE As String = "Single"
        Public Const TYPE_TEXT As String = "Text"
        Public Const TYPE_BOOLEAN As String = "Boolean"
        Public Const TYPE_GLACCTID As String = "GL Account ID"
        Public Const TYPE_VENDID As String = "Vendor ID"
        Public Const TYPE_CUSTID As String = "Customer ID"
        Public Const TYPE_CUSTTYPE As String = "Customer Type"
        Public Const TYPE_SALPERSID As String = "Salesperson ID"
        Public Const TYPE_PRODID As String = "Product ID"
        Public Const TYPE_ORDER As String = "Order Number"
        Public Const TYPE_PICKLIST As String = "Picklist ID"
        Public Const TYPE_QUOTE As String = "Quote Number"
        Public Const TYPE_PO As String = "PO Number"
        Public Const TYPE_RFQ As String = "RFQ"
        Public Const TYPE_PRODCLS As String = "Product Class"
        Public Const TYPE_PRODTYPE As String = "Product Type"
        Public Const TYPE_WH As String = "Warehouse"
        Public Const TYPE_ASOF As String = "As Of"
        Public Const TYPE_JOB As String = "Job ID"
        Public Const TYPE_ISSUE As String = "Issue ID"
        Public Const TYPE_SHIPMENT As String = "Shipment Number"

        ''' <summary>
        ''' Relation codes held in a criterion's Relation and matched in GetCriteriaSelectionFormula
        ''' for comparisons, lists and relative periods. REL_ASOF has the same value as REL_LE, so
        ''' an "As Of" relation reaches the same "&lt;=" branch.
        ''' </summary>
        Public Const REL_EQ As String = "="
        Public Const REL_GT As String = ">"
        Public Const REL_GE As String = ">="
        Public Const REL_LT As String = "<"
        Public Const REL_LE As String = "<="
        Public Const REL_ASOF As String = "<="
        Public Const REL_NOT As String = "<>"
        Public Const REL_IN As String = "IN"
        Public Const REL_NOTIN As String = "NOT IN"
        Public Const REL_BT As String = "BT"
        Public Const REL_TW As String = "TW"
        Public Const REL_TM As String = "TM"
        Public Const REL_TQ As String = "TQ"
        Public Const REL_TY As String = "TY"
        Public Const REL_LW As String = "LW"
        Public Const REL_LM As String = "LM"
        Public Const REL_LQ As String = "LQ"
        Public Const REL_LY As String = "LY"
        Public Const REL_SW As String = "SW"
        Public Const REL_SM As String = "SM"
        Public Const REL_SQ As String = "SQ"
        Public Const REL_SY As String = "SY"
        Public Const REL_WTD As String = "WTD"
        Public Const REL_MTD As String = "MTD"
        Public Const REL_YTD As String = "YTD"
        Public Const REL_LYTD As String = "LYTD"
        Public Const REL_LYMTD As String = "LMTD"

        ''' <summary>
        ''' Display labels for relations. "All", "Today", "Between" and "Like" are also the values
        ''' GetCriteriaSelectionFormula compares Relation against, so criteria using those relations
        ''' carry the label rather than a short code.
        ''' </summary>
        Public Const REL_ALL_TEXT As String = "All"
        Public Const REL_TODAY_TEXT As String = "Today"
        Public Const REL_BT_TEXT As String = "Before Today"
        Public Const REL_TW_TEXT As String = "This Week"
        Public Const REL_TM_TEXT As String = "This Month"
        Public Const REL_TQ_TEXT As String = "This Quarter"
        Public Const REL_TY_TEXT As String = "This Year"
        Public Const REL_LW_TEXT As String = "Last Week"
        Public Const REL_LM_TEXT As String = "Last Month"
        Public Const REL_LQ_TEXT As String = "Last Quarter"
        Public Const REL_LY_TEXT As String = "Last Year"
        Public Const REL_SW_TEXT As String = "Specific Week"
        Public Const REL_SM_TEXT As String = "Specific Month"
        Public Const REL_SQ_TEXT As String = "Specific Quarter"
        Public Const REL_SY_TEXT As String = "Specific Year"
        Public Const REL_WTD_TEXT As String = "Week-to-date"
        Public Const REL_MTD_TEXT As String = "Month-to-date"
        Public Const REL_YTD_TEXT As String = "Year-to-date"
        Public Const REL_LYTD_TEXT As String = "Last Year-to-date"
        Public Const REL_LYMTD_TEXT As String = "Last Year Month-to-date"

        ''' <summary>
        ''' Labels for comparison relations; the *_DATE_TEXT entries give date wording for the same
        ''' comparison. GetSelectionCriteria gives every parameter entry the "Equal To" label.
        ''' </summary>
        Public Const REL_BETWEEN_TEXT As String = "Between"
        Public Const REL_EQ_TEXT As String = "Equal To"
        Public Const REL_GT_TEXT As String = "Greater Than"
        Public Const REL_GT_DATE_TEXT As String = "After"
        Public Const REL_GE_TEXT As String = "Greater Than Or Equal To"
        Public Const REL_GE_DATE_TEXT As String = "On or After"
        Public Const REL_LT_TEXT As String = "Less Than"
        Public Const REL_LT_DATE_TEXT As String = "Before"
        Public Const REL_LE_TEXT As String = "Less Than Or Equal To"
        Public Const REL_LE_DATE_TEXT As String = "On or Before"
        Public Const REL_LIKE_TEXT As String = "Like"
        Public Const REL_ASOF_TEXT As String = "As Of"
        Public Const REL_NOT_TEXT As String = "Not Equal To"

        Public Const REL_IN_TEXT As String = "In"
        Public Const REL_NOTIN_TEXT As String = "Not In"

        ''' <summary>
        ''' Set by Dispose(Boolean) so a repeated Dispose does not try to close the document again.
        ''' </summary>
        Private disposedValue As Boolean        'To detect redundant calls

        ''' <summary>
        ''' Turns a failure message from InitByReportSettings into an ACCTivateException, so the
        ''' caller never receives a half-initialised object.
        ''' </summary>
        Public Sub New(ByVal ReportInfo As ReportSettings, ByVal Criteria As RptCriteria)
            Dim Msg As String = ""
            InitByReportSettings(ReportInfo, Nothing, Criteria, Msg)
            If Msg <> "" Then Throw New ACCTivateException(Msg)
        End Sub

        ''' <summary>
        ''' Takes an already loaded document instead of reading the file; tables, the formula copy
        ''' and parameters are still set up from it.
        ''' </summary>
        Public Sub New(ByVal ReportInfo As ReportSettings, ReportObj As ReportDocument, ByVal Criteria As RptCriteria)
            Dim Msg As String = ""
            InitByReportSettings(ReportInfo, ReportObj, Criteria, Msg)
            If Msg <> "" Then Throw New ACCTivateException(Msg)
        End Sub

        ''' <summary>
        ''' Leaves every field empty; LoadByReportSettings uses it and then calls
        ''' InitByReportSettings itself.
        ''' </summary>
        Protected Sub New()

        End Sub

        ''' <summary>
        ''' Non-throwing alternative to the constructors: a failure comes back as Nothing with a
        ''' non-empty Message, for example a missing file gives Nothing plus the not-found text from
        ''' Msg_ReportFileNotFound.
        ''' </summary>
        Public Shared Function LoadByReportSettings(ByVal ReportInfo As ReportSettings, ByVal Criteria As RptCriteria, ByRef Message As String) As Report
            Dim NewReport As New Report
            NewReport.InitByReportSettings(ReportInfo, Nothing, Criteria, Message)
            If Message <> "" Then Return Nothing
            Return NewReport
        End Function

        ''' <summary>
        ''' Message carries the outcome: it is set and the method exits early on a load failure, and
        ''' reset to "" only at the end on success. An early exit leaves m_Parameters and
        ''' m_OriginalSelectionFormula unset, which is why the constructors throw and
        ''' LoadByReportSettings returns Nothing whenever Message is not empty.
        ''' </summary>
        Public Sub InitByReportSettings(ByVal ReportInfo As ReportSettings, ReportObj As ReportDocument, ByVal Criteria As RptCriteria, ByRef Message As String)
            ' Substituting an empty collection lets the rest of the class call members on
            ' m_Criteria without a null check.
            m_Criteria = If(Criteria Is Nothing, New RptCriteria, Criteria)
            ' Assigned before loading because Session, used for the error messages and for
            ' SetTablesRecursive, reads through m_ReportSettings.
            m_ReportSettings = ReportInfo
            If ReportObj Is Nothing Then
                CrystalRep = New ReportDocument

                Try
                    ' A missing file is reported through Message instead of letting Load throw.
                    If IO.File.Exists(ReportInfo.ReportPath) Then
                        CrystalRep.Load(ReportInfo.ReportPath)
                        ' Turns off the report option that keeps fetched data with the report.
                        CrystalRep.ReportOptions.EnableSaveDataWithReport = False

                        ' Company option that defaults to True when unset; it sets NoPrinter to
                        ' False so the document lays out pages using printer information.
                        If m_ReportSettings.Session.Company.GetOptionBool("Report", "AlwaysOptimizeForPrinter", True) Then
                            CrystalRep.PrintOptions.NoPrinter = False
                        End If
                    Else
                        Message = Msg_ReportFileNotFound(Session, ReportInfo.ReportFilename, ReportInfo.ReportID)
                        Exit Sub
                    End If
                Catch ex As LoadSaveReportException
                    Message = Msg_ReportFileNotFound(Session, ReportInfo.ReportFilename, ReportInfo.ReportID)
                    Exit Sub
                Catch ex As CrystalReportsException
                    'This error can occur when the name of the library server is used in the Data Source name
                    'Can also occur for other reasons
                    Message = ex.Message
                    ' The inner exception text is added on a new line so both levels of detail
                    ' reach the caller.
                    If ex.InnerException IsNot Nothing Then
                        Message &= vbNewLine & ex.InnerException.Message
                    End If
                    Exit Sub
                Catch ex As IO.FileNotFoundException
                    Message = Msg_ReportFileNotFound(Session, ReportInfo.ReportFilename, ReportInfo.ReportID)
                    Exit Sub
                Catch ex As Exception
                    Throw
                End Try

            Else
                ' A supplied document is used as it is: none of the load-time options above are
                ' applied to it.
                CrystalRep = ReportObj
            End If

            ' Copied before Init ever assigns RecordSelectionFormula, so this is the report's own
            ' filter.
            m_OriginalSelectionFormula = CrystalRep.RecordSelectionFormula

            ' Runs after the document is set because both the table rewiring and the RptParameters
            ' collection read from it.
            SetTablesRecursive(Session, CrystalRep)
            m_Parameters = New RptParameters(CrystalRep)
            ' Default as-of date; an "As Of" criterion replaces it during Init.
            m_AsOfDate = Today

            Message = ""
        End Sub

        ''' <summary>
        ''' Builds the ReportSettings from the report ID and delegates, so it throws on failure like
        ''' the other constructors.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal ReportID As String, Optional ByVal Criteria As RptCriteria = Nothing)
            Me.New(New ReportSettings(Session, ReportID), Criteria)
        End Sub

        ''' <summary>
        ''' Prepares the object for a fresh run: fetched data, stored parameter values, criteria,
        ''' extra formula and as-of date are all reset. m_OriginalSelectionFormula is kept, so the
        ''' report's own filter still applies at the next Init.
        ''' </summary>
        Public Sub DiscardSavedData()
            ' Refresh drops the data already fetched so the next preview, print or export queries
            ' again.
            CrystalRep.Refresh()
            m_Parameters.Reset()

            m_Criteria.Clear()
            m_SelectionFormula = ""
            m_AsOfDate = Today
        End Sub

        ''' <summary>
        ''' Crystal enum value; the interface version below returns the same value cast to Integer
        ''' for callers that do not reference the Crystal types.
        ''' </summary>
        Public ReadOnly Property PaperSize As CrystalDecisions.Shared.PaperSize
            Get
                Return CrystalRep.PrintOptions.PaperSize
            End Get
        End Property

        Private ReadOnly Property IReport_PaperSize As Integer Implements IReport.PaperSize
            Get
                Return CInt(CrystalRep.PrintOptions.PaperSize)
            End Get
        End Property

        ''' <summary>
        ''' Applies SetTables to the main document and then to each document in its Subreports
        ''' collection, so every table the report reads is repointed at the session's data.
        ''' </summary>
        Private Shared Sub SetTablesRecursive(ByVal Session As Session, ByVal CrystalRep As ReportDocument)
            SetTables(Session, CrystalRep)
            For Each SubReport As ReportDocument In CrystalRep.Subreports
                SetTables(Session, SubReport)
            Next
        End Sub

        ''' <summary>
        ''' Picks how to repoint each table from the lower-cased name of its database driver DLL;
        ''' tables using any other driver keep the connection stored in the file.
        ''' </summary>
        Private Shared Sub SetTables(ByVal Session As Session, ByVal CrystalRep As ReportDocument)
            Dim Tables As CrystalDecisions.CrystalReports.Engine.Tables = CrystalRep.Database.Tables
            For Index As Integer = 0 To Tables.Count - 1
                ' Lower-casing lets the Select Case match however the DLL name is capitalised in
                ' the report.
                Dim DLL As String = LCase(Tables(Index).DllName())

                Select Case DLL
                    Case "pdsodbc.dll"
                        Tables(Index).SetVELVATRAConnection(Session.CompanyIniInfo)
                    ' For this driver the table location is a file path: only its base name is
                    ' kept and it is placed under the company's VELVATRAPath.
                    Case "pdbbtrv.dll"
                        'Get the name of the original table location
                        Dim BaseLocation As String = Common.Basename(Tables(Index).Location)

                        'Point the location to VELVATRA tables
                        Tables(Index).Location = Session.CompanyIniInfo.VELVATRAPath & "\" & BaseLocation
                    ' The Boolean argument tells SetConnection whether the configured OLE DB
                    ' provider name equals "MSOLEDBSQL".
                    Case "pdsoledb.dll", "crdb_ado.dll"
                        Tables(Index).SetConnection(Session.CompanyIniInfo, Session.Application.Configuration.OLEDBProviderName = "MSOLEDBSQL")
                        ' When applying the log-on fails while integrated security is on, it is
                        ' retried once with integrated security off, and a second failure
                        ' propagates; when integrated security was already off, the error is
                        ' dropped and the loop goes on to the next table.
                        Try
                            Tables(Index).ApplyLogOnInfo()
                        Catch ex As Exception
                            'Distinguish between Crystal connection and OLEDB connection
                            If Tables(Index).LogOnInfo.ConnectionInfo.IntegratedSecurity Then
                                'In this case, we have a Crystal connection, which breaks down when running as a service
                                Tables(Index).LogOnInfo.ConnectionInfo.IntegratedSecurity = False
                                Tables(Index).ApplyLogOnInfo()
                            End If
                        End Try
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns the concrete array; .NET array covariance lets RptSelectionCriterion() be
        ''' returned where IRptSelectionCriterion() is expected.
        ''' </summary>
        Private Function IReport_GetSelectionCriteria(ByVal UseExistingValues As Boolean, ByVal MissingValuesOnly As Boolean, ByVal UseDefaults As Boolean) As IRptSelectionCriterion() Implements IReport.GetSelectionCriteria
            Return GetSelectionCriteria(UseExistingValues, MissingValuesOnly, UseDefaults)
        End Function

        ''' <summary>
        ''' Builds one prompt entry per user-facing parameter of the main report: names starting
        ''' with "_" (filled by SetParameters) and subreport parameters are skipped. UseDefaults
        ''' seeds the value from the first discrete default, UseExistingValues lets a stored value
        ''' replace it, and MissingValuesOnly drops parameters that already hold a stored value.
        ''' Each entry is Required, flagged as a parameter and uses the "Equal To" label.
        ''' </summary>
        Public Function GetSelectionCriteria(ByVal UseExistingValues As Boolean, ByVal MissingValuesOnly As Boolean, ByVal UseDefaults As Boolean) As RptSelectionCriterion()
            Dim Criteria As New List(Of RptSelectionCriterion)
            Dim Parameters As CrystalDecisions.Shared.ParameterFields = CrystalReport.ParameterFields
            For Index As Integer = 0 To Parameters.Count - 1
                Dim ParameterField As CrystalDecisions.Shared.ParameterField = Parameters(Index)
                ' An empty ReportName means the parameter belongs to the main report rather than
                ' to a subreport.
                If Left(ParameterField.Name, 1) <> "_" AndAlso ParameterField.ReportName = "" Then
                    Dim Parameter As RptParameter = m_Parameters.GetParameterByName(Parameters(Index).ReportName, Parameters(Index).Name)
                    If MissingValuesOnly AndAlso Parameter.Value IsNot Nothing Then
                        'Ignore
                    Else
                        Dim Criterion As New RptSelectionCriterion
                        With Criterion
                            ' Label is the prompt text when there is one, otherwise the name with
                            ' "{?" and "}" removed, so "{?Region}" becomes "Region".
                            If Parameters(Index).PromptText = "" Then
                                .Field = Replace(Replace(Parameters(Index).Name, "{?", ""), "}", "")
                            Else
                                .Field = Parameters(Index).PromptText
                            End If
                            .Relation = REL_EQ_TEXT
                            .Value1 = ""
                            .Value2 = ""
                            .Type = ParameterValueKindToString(ParameterField.ParameterValueType)

                            Dim Value As Object = Nothing
                            ' Boolean parameters start at "Yes" whether or not UseDefaults is set;
                            ' a stored value can still replace it below.
                            If ParameterField.ParameterValueType = ParameterValueKind.BooleanParameter Then
                                Value = "Yes"
                            ElseIf UseDefaults Then
                                If ParameterField.DefaultValues.Count > 0 Then
                                    ' Only a discrete first default is used; a range default
                                    ' leaves Value as Nothing, so Value1 stays "".
                                    If TypeOf (ParameterField.DefaultValues(0)) Is ParameterDiscreteValue Then
                                        Value = CType(ParameterField.DefaultValues(0), ParameterDiscreteValue).Value
                                    End If
                                End If
                            End If

                            ' Runs after the default logic so that a stored value takes precedence
                            ' over the report's default.
                            If UseExistingValues Then
                                If Parameter IsNot Nothing Then
                                    If Parameter.Value IsNot Nothing Then
                                        Value = Parameter.Value
                                    End If
                                End If
                            End If

                            If Value IsNot Nothing Then
                                ' Boolean values are shown as "Yes" or "No" through CBoolean; a
                                ' stored True gives "Yes".
                                If .Type = Report.TYPE_BOOLEAN Then
                                    .Value1 = If(CBoolean(Value), "Yes", "No")
                                Else
                                    .Value1 = Value
                                End If
                            End If
                            ' Keeps the Crystal parameter name and owning report so the entry can
                            ' be matched back to its parameter when values come back.
                            .DBField = Parameters(Index).ParameterFieldName
                            .ReportName = Parameters(Index).ReportName
                            .Required = True
                            .Parameter = True
                        End With
                        Criteria.Add(Criterion)
                    End If
                End If
            Next
            Return Criteria.ToArray
        End Function

        ''' <summary>
        ''' Looks the parameter up by owning report ("" for the main report) and name; an unknown
        ''' name is ignored. The value only reaches the document when Init next runs.
        ''' </summary>
        Public Sub SetParameter(ByVal ReportName As String, ByVal Name As String, ByVal Value As Object)
            Dim Parameter As RptParameter = m_Parameters.GetParameterByName(ReportName, Name)
            If Parameter IsNot Nothing Then
                Parameter.Let_Value(Value)
            End If
        End Sub

        ''' <summary>
        ''' Counts every parameter field, including "_" fields and subreport parameters, so it can
        ''' be larger than the array GetSelectionCriteria returns.
        ''' </summary>
        Public Function GetParameterCount() As Integer
            Return CrystalReport.ParameterFields.Count
        End Function

        Public Function GetTables() As RptTable()
            ' The array's upper bound is Count - 1, so a report with no tables yields an empty
            ' array; positions match the document's table indexes, which GetTableFields expects.
            Dim Tables(CrystalReport.Database.Tables.Count - 1) As RptTable
            For Index As Integer = 0 To CrystalReport.Database.Tables.Count - 1
                Tables(Index) = New RptTable(CrystalReport.Database.Tables(Index))
            Next
            Return Tables
        End Function

        Private Function IReport_GetTables() As IRptTable() Implements IReport.GetTables
            Return GetTables()
        End Function

        ''' <summary>
        ''' TableIndex is zero-based, matching GetTables; an index outside the table collection
        ''' fails inside the Crystal collection.
        ''' </summary>
        Public Function GetTableFields(ByVal TableIndex As Integer) As RptTableField()
            Dim Fields As CrystalDecisions.CrystalReports.Engine.DatabaseFieldDefinitions = CrystalReport.Database.Tables(TableIndex).Fields
            Dim TableFields(Fields.Count - 1) As RptTableField
            For Index As Integer = 0 To Fields.Count - 1
                TableFields(Index) = New RptTableField(Fields(Index))
            Next
            Return TableFields
        End Function

        Private Function IReport_GetTableFields(ByVal TableIndex As Integer) As IRptTableField() Implements IReport.GetTableFields
            Return GetTableFields(TableIndex)
        End Function

        Private Function IReport_GetParameterByName(ByVal ReportName As String, ByVal Name As String) As IRptParameter Implements IReport.GetParameterByName
            Return m_Parameters.GetParameterByName(ReportName, Name)
        End Function

        Public Sub ResetParameters()
            m_Parameters.Reset()
        End Sub

        ''' <summary>
        ''' Number and currency parameters both map to "Float"; any other kind, such as time or
        ''' date-time, maps to "".
        ''' </summary>
        Public Shared Function ParameterValueKindToString(ValueType As ParameterValueKind) As String
            Select Case ValueType
                Case ParameterValueKind.BooleanParameter
                    Return TYPE_BOOLEAN
                Case ParameterValueKind.DateParameter
                    Return TYPE_DATE
                Case ParameterValueKind.NumberParameter, ParameterValueKind.CurrencyParameter
                    Return TYPE_FLOAT
                Case ParameterValueKind.StringParameter
                    Return TYPE_TEXT
                Case Else
                    Return ""
            End Select
        End Function

        Private Function IReport_GetParameter(ByVal Index As Integer) As IRptParameter Implements IReport.GetParameter
            Return m_Parameters.GetParameter(Index)
        End Function

        ''' <summary>
        ''' Writes two families of parameters straight into the document. Main-report parameters
        ''' whose name starts with "_" get values from company settings, the session user, the
        ''' edition, m_AsOfDate or the criteria summary, chosen by the lower-cased name after the
        ''' underscore; unrecognised "_" names are left untouched. Parameters starting with "@" take
        ''' Value1 of the first criterion whose field matches.
        ''' </summary>
        Private Sub SetParameters()

            Dim Parameters As CrystalDecisions.Shared.ParameterFields = CrystalReport.ParameterFields
            Dim Criterion As RptCriterion

            'Company Information
            Dim CompName As String = DefaultIfNull(Session.Company.SysTable("Name"), "")
            Dim Add1 As String = DefaultIfNull(Session.Company.SysTable("Address1"), "")
            Dim Add2 As String = DefaultIfNull(Session.Company.SysTable("Address2"), "")
            Dim City As String = DefaultIfNull(Session.Company.SysTable("City"), "")
            Dim State As String = DefaultIfNull(Session.Company.SysTable("State"), "")
            Dim Zip As String = DefaultIfNull(Session.Company.SysTable("Zip"), "")
            Dim Country As String = DefaultIfNull(Session.Company.SysTable("Country"), "")

            For Index As Integer = 0 To Parameters.Count - 1
                Dim ParameterField As CrystalDecisions.Shared.ParameterField = Parameters(Index)
                If Left(ParameterField.Name, 1) = "_" AndAlso ParameterField.ReportName = "" Then
                    ' Drops the leading "_" and lower-cases the rest, so "_AsOfDate" matches the
                    ' "asofdate" case.
                    Dim Parameter As String = LCase(Mid(Parameters(Index).Name, 2, Len(Parameters(Index).Name) - 1))
                    Select Case Parameter
                        Case "companyname"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(CompName)
                        Case "companynameandaddress"
                            ' Address block: name, Address1, Address2 when present, then "City,
                            ' State Zip"; a blank Address2 line is left out rather than printed
                            ' empty.
                            Dim Address As String = CompName & vbNewLine & Add1
                            If Add2 <> "" Then
                                Address &= vbNewLine & Add2 & vbNewLine & City & ", " & State & " " & Zip
                            Else
                                Address &= vbNewLine & City & ", " & State & " " & Zip
                            End If
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Address)
                        Case "companyaddress"
                            Dim Address As String = Add1
                            If Add2 <> "" Then
                                Address &= vbNewLine & Add2 & vbNewLine & City & ", " & State & " " & Zip
                            Else
                                Address &= vbNewLine & City & ", " & State & " " & Zip
                            End If
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Address)
                        Case "companyaddress1"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Add1)
                        Case "companyaddress2"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Add2)
                        Case "companycity"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(City)
                        Case "companystate"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(State)
                        Case "companyzip"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Zip)
                        Case "companycountry"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Country)
                        Case "companycitystatezip"
                            ' With both city and state present the result is "City, State Zip";
                            ' otherwise the parts are joined without the comma, so a blank state
                            ' gives "City Zip" and a blank city gives "State Zip".
                            If City <> "" AndAlso State <> "" Then
                                ClearCurrentValueAndRange(ParameterField)
                                ParameterField.AddCurrentValue(City & ", " & State & " " & Zip)
                            Else
                                ClearCurrentValueAndRange(ParameterField)
                                ParameterField.AddCurrentValue(City & State & " " & Zip)
                            End If
                        Case "companyphone"
                            Dim Phone As String = DefaultIfNull(Session.Company.SysTable("Phone"), "")
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Phone)
                        Case "companyfax"
                            Dim Fax As String = DefaultIfNull(Session.Company.SysTable("FAX"), "")
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Fax)
                        Case "companyemail"
                            Dim EMail As String = DefaultIfNull(Session.Company.SysTable("EMail"), "")
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(EMail)
                        Case "companyweb"
                            Dim WebAddress As String = DefaultIfNull(Session.Company.SysTable("WebAddress"), "")
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(WebAddress)
                        Case "companyein"
                            Dim EIN As String = DefaultIfNull(Session.Company.SysTable("EIN"), "")
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(EIN)
                        ' Reads the same EIN column as "companyein"; "companybusinessnumber"
                        ' likewise reads the same SSN column as "companyssn".
                        Case "companyvatnumber"
                            Dim EIN As String = DefaultIfNull(Session.Company.SysTable("EIN"), "")
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(EIN)
                        Case "companyssn"
                            Dim SSN As String = DefaultIfNull(Session.Company.SysTable("SSN"), "")
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(SSN)
                        Case "companybusinessnumber"
                            Dim SSN As String = DefaultIfNull(Session.Company.SysTable("SSN"), "")
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(SSN)
                        Case "companyhomecurrencycode"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(If(Session.Company.HomeCurrencyCode, ""))

                        Case "asofdate"
                            ClearCurrentValueAndRange(ParameterField)
                            ' m_AsOfDate is current here because Init runs
                            ' GetCriteriaSelectionFormula, which may change it, before calling
                            ' this method.
                            ParameterField.AddCurrentValue(m_AsOfDate)

                        Case "selections"
                            ClearCurrentValueAndRange(ParameterField)
                            ' The summary comes from the last GetCriteriaSelectionFormula: "All"
                            ' when every matched criterion is "All", and "" when no criterion
                            ' matched, giving "Selections: ".
                            ParameterField.AddCurrentValue("Selections: " & m_CriteriaSelectionText)

                        Case "currentuserid"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Session.User.LogonID)

                        Case "currentusername"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Session.User.FullName)

                        Case "currentusersalespersonid"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Session.User.SalespersonID)
                        Case "edition"
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Common.Edition)
                    End Select
                ElseIf Left(ParameterField.Name, 1) = "@" Then
                    Dim ParameterContent As String = Mid(ParameterField.Name, 2, Len(ParameterField.Name) - 1)
                    For iCriterion As Integer = 1 To m_Criteria.Count
                        Criterion = m_Criteria(iCriterion)
                        ' Or evaluates both comparisons; only the first matching criterion is
                        ' applied because of the Exit For.
                        If StrComp(Replace(Criterion.Field, " ", ""), ParameterContent, vbTextCompare) = 0 Or StrComp(Criterion.Field, ParameterField.PromptText, vbTextCompare) = 0 Then
                            ClearCurrentValueAndRange(ParameterField)
                            ParameterField.AddCurrentValue(Criterion.Value1)
                            Exit For
                        End If
                    Next iCriterion
                End If
            Next Index
        End Sub

        ''' <summary>
        ''' With ("{T.A} &gt; 0", "", "{T.B} = 1") the result is "({T.A} &gt; 0) AND ({T.B} = 1)"; a
        ''' single non-blank part is returned without parentheses and no parts gives "". The
        ''' parentheses keep an OR inside one part from binding across the AND.
        ''' </summary>
        Private Function ComposeFormula(ParamArray SubExpressions As String()) As String
            'Returns an expression equivalent to:
            '   Formula(0) AND Formula(1) .... AND Formula(n)
            'Ignores expressions that are blank apart from line breaks.
            Dim List As New List(Of String)
            For Each Expression As String In SubExpressions
                If Trim(Replace(Replace(Expression, vbCr, ""), vbLf, "")) <> "" Then
                    List.Add(Expression)
                End If
            Next
            If List.Count = 0 Then
                Return ""
            ElseIf List.Count = 1 Then
                Return List(0)
            Else
                Dim Result As New StringBuilder
                For Each Expression As String In List
                    If Result.Length > 0 Then Result.Append(" AND ")
                    Result.Append("(")
                    Result.Append(Expression)
                    Result.Append(")")
                Next
                Return Result.ToString
            End If
        End Function

        ''' <summary>
        ''' Order matters: GetCriteriaSelectionFormula sets m_CriteriaSelectionText and may change
        ''' m_AsOfDate, both read by SetParameters. SetParameters runs last, so its "_" and "@"
        ''' values replace any stored values copied into the same fields just before.
        ''' </summary>
        Private Sub Init()

            'Record Selection Formula
            Dim StandardExpression As String = GetCriteriaSelectionFormula()

            ' Rebuilt from the load-time copy every time, so repeated Init calls give the same
            ' formula for the same inputs.
            CrystalRep.RecordSelectionFormula = ComposeFormula(m_OriginalSelectionFormula, StandardExpression, m_SelectionFormula)
            ' Turns on the report option to use database indexes when selecting records.
            CrystalReport.ReportOptions.EnableUseIndexForSpeed = True

            'Set unspecific paramters by user input
            For Index As Integer = 0 To CrystalRep.ParameterFields.Count - 1
                Dim ParameterField As CrystalDecisions.Shared.ParameterField = CrystalRep.ParameterFields(Index)
                Dim Parameter As RptParameter = m_Parameters.GetParameterByName(ParameterField.ReportName, ParameterField.Name)
                ' Only parameters with a stored value are written; the others keep whatever the
                ' document already holds, which HasMissingParameterValues can detect.
                If Parameter IsNot Nothing AndAlso Parameter.Value IsNot Nothing Then
                    ClearCurrentValueAndRange(ParameterField)
                    ParameterField.AddCurrentValue(Parameter.Value)
                End If
            Next

            'set special parameters by settings
            SetParameters()

        End Sub

        ''' <summary>
        ''' Runs Init before on-screen display; errors that HandleException recognises come back as
        ''' exceptions with user-facing text, and anything else is rethrown.
        ''' </summary>
        Public Sub PrepareForPreview()
            Try
                Init()
            Catch ex As Exception
                If HandleException(ex) Then
                    'No action, continue
                Else
                    Throw
                End If
            End Try
        End Sub


        Private Function GetDefaultPaperSizeFromPrinter() As ReportSettings.PaperSizeResult
            Dim PrinterSettings As New System.Drawing.Printing.PrinterSettings
            If ReportSettings.PrinterName <> "" Then PrinterSettings.PrinterName = ReportSettings.PrinterName

            For Each PrinterSource As System.Drawing.Printing.PaperSource In PrinterSettings.PaperSources
                If PrinterSource.RawKind = ReportSettings.PaperSource Then
                    PrinterSettings.DefaultPageSettings.PaperSource = PrinterSource
                    Exit For
                End If
            Next

            Return ReportSettings.GetPaperSize(PrinterSettings.DefaultPageSettings.PaperSize, PrinterSettings.PaperSizes)
        End Function

        ''' <summary>
        ''' Exports through the supplied control's request context and its MainDocument rather than
        ''' the print output controller, and it does not call Init itself. Caller-supplied Options
        ''' are used as given; without them only CSV and PDF get default options, and other formats
        ''' get no format options.
        ''' </summary>
        Public Sub ExportReport(ByVal Control As CrystalReportsControl, ByVal Format As CrystalDecisions.Shared.ExportFormatType, ByVal ExportFilepath As String, Optional ByVal Options As CrystalDecisions.Shared.ExportFormatOptions = Nothing)
            Try
                Dim PdfData As CrystalDecisions.ReportAppServer.CommonObjectModel.ByteArray = Nothing
                Dim ExportOpt As New CrystalDecisions.Shared.ExportOptions
                ExportOpt.ExportFormatType = Format
                If Options Is Nothing Then
                    'Export
                    If Format = CrystalDecisions.Shared.ExportFormatType.CharacterSeparatedValues Then
                        'Set Column detail to comma-separated text
                        Dim CSVOptions As New CrystalDecisions.Shared.CharacterSeparatedValuesFormatOptions
                        ' Each value is wrapped in double quotes and values are separated by
                        ' commas; ReportSettings.LegacyCSVExport picks the legacy or standard CSV
                        ' mode.
                        CSVOptions.Delimiter = Chr(34)
                        CSVOptions.SeparatorText = ","
                        If ReportSettings.LegacyCSVExport = True Then
                            CSVOptions.ExportMode = CrystalDecisions.Shared.CsvExportMode.Legacy
                        Else
                            CSVOptions.ExportMode = CrystalDecisions.Shared.CsvExportMode.Standard
                        End If
                        ' Report and group sections are exported in isolated mode instead of being
                        ' merged into the detail rows.
                        CSVOptions.ReportSectionsOption = CrystalDecisions.Shared.CsvExportSectionsOption.ExportIsolated
                        CSVOptions.GroupSectionsOption = CrystalDecisions.Shared.CsvExportSectionsOption.ExportIsolated
                        ExportOpt.ExportFormatOptions = CSVOptions
                    ElseIf Format = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat Then
                        Dim PDFOptions As New CrystalDecisions.Shared.PdfFormatOptions
                        ' PDF output gets bookmarks built from the report's group tree.
                        PDFOptions.CreateBookmarksFromGroupTree = True
                        ExportOpt.ExportFormatOptions = PDFOptions

                    End If
                Else
                    ExportOpt.ExportFormatOptions = Options
                End If
                Dim ExportReqContext As New CrystalDecisions.Shared.ExportRequestContext
                ExportReqContext.ExportInfo = ExportOpt
                Control.GetRequestContext(ExportReqContext)

                'Export may result in a COM exception with the message "No error.", so retry a few times

                Dim i As Integer = 0
                ' Retry pattern shared with Export and PrintReport: up to five attempts. Success
                ' leaves the loop, a "No error." exception is logged and retried, the fifth one is
                ' logged and rethrown, and any other exception is rethrown at once. Two failures
                ' followed by a success give two log lines and an exported file on the third
                ' attempt.
                Do
                    i += 1
                    Try
                        Control.MainDocument.Export(ExportReqContext, ExportFilepath)
                        Exit Do
                    Catch ex As Exception
                        If IsNoError(ex) Then
                            ' The log text says "ignored" for attempts one to four and leaves it
                            ' out on the fifth, which is the one rethrown.
                            ErrorLog.MsgLog("Report.ExportReport() ""No error."" exception " & If(i = 5, "", "ignored ") & "(Hresult 0x" & Hex(ex.HResult) & "): " & ex.Message, Nothing, "")
                            If i = 5 Then Throw Else Continue Do
                        Else
                            Throw
                        End If
                    End Try
                Loop Until i = 5
            Catch ex As Exception
                ' A "No error." failure that outlasts all five attempts is turned into "Unable to
                ' print or export report. Try again." by HandleException.
                If HandleException(ex) Then
                    'No action, continue
                Else
                    Throw
                End If
            End Try
        End Sub

        ''' <summary>
        ''' ModifyUserPaperSize receives the height and width in twips in that order for portrait
        ''' and swapped for landscape; PrintReport passes the report's page content height and
        ''' width.
        ''' </summary>
        Private Sub SetPaperSize(ByVal PrintOutputController As CrystalDecisions.ReportAppServer.Controllers.PrintOutputController, ByVal PrintInLandscape As Boolean, ByVal PaperHeightInTwips As Integer, ByVal PaperWidthInTwips As Integer)
            If PrintInLandscape Then
                'Switch Width and Height
                CType(PrintOutputController, ISCRPrintOutputController).ModifyUserPaperSize(PaperWidthInTwips, PaperHeightInTwips)
            Else
                CType(PrintOutputController, ISCRPrintOutputController).ModifyUserPaperSize(PaperHeightInTwips, PaperWidthInTwips)
            End If
        End Sub

        ''' <summary>
        ''' Prints through the report client's print output controller. The current print options
        ''' and orientation are captured first and put back in Finally, so changes made for this job
        ''' do not stay on the document for a later preview or export. An orientation set explicitly
        ''' in ReportSettings takes precedence over the report's own orientation.
        ''' </summary>
        Public Sub PrintReport()
            ' Clone(True) keeps a separate copy of the options, so the orientation and size
            ' changes below do not alter what Finally restores.
            Dim WorkingPrintOptions As CrystalDecisions.ReportAppServer.ReportDefModel.PrintOptions = CType(CType(CrystalRep.ReportClientDocument.PrintOutputController, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintOutputController).GetPrintOptions(), CrystalDecisions.ReportAppServer.ReportDefModel.ISCRPrintOptions).Clone(True)
            Dim defPaperOrientation As CrPaperOrientationEnum = CType(CType(CrystalRep.ReportClientDocument.PrintOutputController, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintOutputController).GetPrintOptions(), CrystalDecisions.ReportAppServer.ReportDefModel.ISCRPrintOptions).PaperOrientation
            Try
                Dim PrintReportOpt As CrystalDecisions.ReportAppServer.Controllers.PrintReportOptions = New CrystalDecisions.ReportAppServer.Controllers.PrintReportOptionsClass()
                Dim blnPrintLandscape As Boolean
                ' When neither the settings nor the report state an orientation, blnPrintLandscape
                ' stays False and SetPaperSize treats the page as portrait.
                If ReportSettings.Landscape OrElse ReportSettings.Portrait Then
                    blnPrintLandscape = ReportSettings.Landscape
                ElseIf Me.Landscape OrElse Me.Portrait Then
                    blnPrintLandscape = Me.Landscape
                End If

                ' The printer name is only set when ReportSettings can resolve settings for it;
                ' otherwise PrinterName is left at its default.
                If m_ReportSettings.PrinterName <> "" AndAlso ReportSettings.GetPrinterSettings(m_ReportSettings.PrinterName) IsNot Nothing Then CType(PrintReportOpt, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintReportOptions).PrinterName = m_ReportSettings.PrinterName

                CType(PrintReportOpt, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintReportOptions).PrinterDuplex = CType(m_ReportSettings.Duplex, CrPrinterDuplexEnum)
                ' A copy count below 1, such as 0 from unset settings, is raised to 1.
                CType(PrintReportOpt, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintReportOptions).NumberOfCopies = Math.Max(m_ReportSettings.Copies, 1)
                CType(PrintReportOpt, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintReportOptions).Collated = m_ReportSettings.Collate

                ' Company option read with no default; only the value "RPT", in any case, makes
                ' the report file's page setup drive the paper size, and any other value sets no
                ' paper size here.
                Dim SetPageSetupFrom As String = Session.Company.GetOptionStr("Report", "CrystalReportsPageSetupFrom") 'Crystal Reports Page Setup from
                'property PaperSize
                If UCase(SetPageSetupFrom) = "RPT" Then
                    ' When the report's page size is dissociated from the printer paper, a custom
                    ' size built from the page content height and width is applied; otherwise the
                    ' report's paper size enum is converted for the print options.
                    If CrystalRep.PrintOptions.DissociatePageSizeAndPrinterPaperSize Then
                        SetPaperSize(CrystalRep.ReportClientDocument.PrintOutputController, blnPrintLandscape, CrystalRep.PrintOptions.PageContentHeight, CrystalRep.PrintOptions.PageContentWidth)
                    Else
                        CType(PrintReportOpt, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintReportOptions).PaperSize = CrystalDecisions.CrystalReports.Engine.Migration.PrintOptionsConverter.DNETPaperSizeToEROMPaperSize(CrystalRep.PrintOptions.PaperSize)
                    End If
                End If

                If ReportSettings.Landscape OrElse ReportSettings.Portrait Then
                    CType(CrystalRep.ReportClientDocument.PrintOutputController, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintOutputController).ModifyPaperOrientation((If(ReportSettings.Landscape, CrPaperOrientationEnum.crPaperOrientationLandscape, CrPaperOrientationEnum.crPaperOrientationPortrait)))
                ElseIf Me.Landscape OrElse Me.Portrait Then
                    CType(CrystalRep.ReportClientDocument.PrintOutputController, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintOutputController).ModifyPaperOrientation((If(Me.Landscape, CrPaperOrientationEnum.crPaperOrientationLandscape, CrPaperOrientationEnum.crPaperOrientationPortrait)))
                End If
                CType(PrintReportOpt, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintReportOptions).PaperSource = CType(m_ReportSettings.DefaultSource, CrPaperSourceEnum)

                ' Clears any previous page ranges; a range is added only when both FromPage and
                ' ToPage are at least 1, so otherwise every page prints.
                CType(PrintReportOpt, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintReportOptions).RemoveAllPrinterPageRanges()

                If m_ReportSettings.FromPage >= 1 AndAlso m_ReportSettings.ToPage >= 1 Then
                    CType(PrintReportOpt, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintReportOptions).AddPrinterPageRange(m_ReportSettings.FromPage, m_ReportSettings.ToPage)
                End If

                ' Init runs after the print options are set but before printing, so the job uses
                ' the current criteria, formula and parameters.
                Init()

                'Printing may result in a COM exception with the message "No error.", so retry a few times

                Dim i As Integer = 0
                Do
                    i += 1
                    Try
                        CType(CrystalRep.ReportClientDocument.PrintOutputController, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintOutputController).PrintReport(PrintReportOpt)
                        Exit Do
                    Catch ex As Exception
                        If IsNoError(ex) Then
                            ErrorLog.MsgLog("Report.PrintReport() ""No error."" exception " & If(i = 5, "", "ignored ") & "(Hresult 0x" & Hex(ex.HResult) & "): " & ex.Message, Nothing, "")
                            If i = 5 Then Throw Else Continue Do
                        Else
                            Throw
                        End If
                    End Try
                Loop Until i = 5
            Catch ex As Exception
                If HandleException(ex) Then
                    'No action, continue
                Else
                    Throw
                End If
            Finally
                ' Puts back the saved print options and then the original orientation, whether
                ' printing succeeded or failed.
                CType(CrystalRep.ReportClientDocument.PrintOutputController, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintOutputController).ModifyPrintOptions(WorkingPrintOptions)
                CType(CrystalReport.ReportClientDocument.PrintOutputController, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintOutputController).ModifyPaperOrientation(defPaperOrientation)
            End Try

        End Sub

        ''' <summary>
        ''' PDF export that by default refreshes the document afterwards, dropping the fetched data.
        ''' </summary>
        Public Sub ExportToPDF(ByVal ExportFilepath As String, Optional ClearData As Boolean = True)
            Export(CrReportExportFormatEnum.crReportExportFormatPDF, ExportFilepath, ClearData, Nothing)
        End Sub

        ''' <summary>
        ''' Runs Init, builds the export options, exports to a byte array using the same
        ''' five-attempt retry, and writes the bytes to ExportFilepath. Only CSV (double-quote
        ''' delimiter, comma separator) and PDF (group-tree bookmarks) get default options when
        ''' FormatOptions is Nothing. With ClearData the document is refreshed after a successful
        ''' write; an exception skips the refresh.
        ''' </summary>
        <CLSCompliant(False)>
        Public Sub Export(ByVal Format As CrReportExportFormatEnum, ByVal ExportFilepath As String, Optional ClearData As Boolean = True, Optional ByVal FormatOptions As Object = Nothing)
            'FormatOptions is a CrystalDecisions.ReportAppServer.ReportDefModel.ISCRExportFormatOptions interface type object, can be nothing but supplied here
            'for convenience to avoid having to import CrystalDecisions.ReportAppServer.ReportDefModel in calling code.

            Try
                Init()

                Dim PdfData As CrystalDecisions.ReportAppServer.CommonObjectModel.ByteArray = Nothing
                Dim ExportOpt As CrystalDecisions.ReportAppServer.ReportDefModel.ExportOptions = New CrystalDecisions.ReportAppServer.ReportDefModel.ExportOptionsClass
                ExportOpt.ExportFormatType = Format
                If FormatOptions IsNot Nothing Then
                    ExportOpt.FormatOptions = FormatOptions
                ElseIf Format = CrReportExportFormatEnum.crReportExportFormatCharacterSeparatedValues Then
                    'Set Column detail to comma-separated text
                    Dim CSVOptions As CharacterSeparatedValuesExportFormatOptions = New CharacterSeparatedValuesExportFormatOptionsClass
                    CSVOptions.Delimiter = Chr(34)
                    CSVOptions.Separator = ","
                    ExportOpt.FormatOptions = CSVOptions
                ElseIf Format = CrReportExportFormatEnum.crReportExportFormatPDF Then
                    Dim PDFOptions As PDFExportFormatOptions = New PDFExportFormatOptionsClass
                    PDFOptions.CreateBookmarksFromGroupTree = True
                    ExportOpt.FormatOptions = PDFOptions
                End If

                'Export may result in a COM exception with the message "No error.", so retry a few times

                Dim i As Integer = 0
                Do
                    i += 1
                    Try
                        PdfData = CType(CrystalRep.ReportClientDocument.PrintOutputController, CrystalDecisions.ReportAppServer.Controllers.ISCRPrintOutputController).ExportEx(ExportOpt)
                        Exit Do
                    Catch ex As Exception
                        If IsNoError(ex) Then
                            ErrorLog.MsgLog("Report.Export() ""No error."" exception " & If(i = 5, "", "ignored ") & "(Hresult 0x" & Hex(ex.HResult) & "): " & ex.Message, Nothing, "")
                            If i = 5 Then Throw Else Continue Do
                        Else
                            Throw
                        End If
                    End Try
                Loop Until i = 5
                ' PdfData holds the output in whatever format was chosen; File.WriteAllBytes
                ' replaces an existing file, and nothing is written when the export returned
                ' Nothing.
                If PdfData IsNot Nothing Then
                    IO.File.WriteAllBytes(ExportFilepath, PdfData.ByteArray)
                End If
                If ClearData Then CrystalRep.Refresh()
            Catch ex As Exception
                If HandleException(ex) Then
                    'No action, continue
                Else
                    Throw
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Both conditions must hold: one of the two HResult values checked and a message
        ''' containing "No error.", so a different failure carrying one of these HResults is not
        ''' retried.
        ''' </summary>
        Protected Friend Shared Function IsNoError(Ex As Exception) As Boolean
            Return (Ex.HResult = Integer.MinValue OrElse Ex.HResult = -2147418113) AndAlso Ex.Message.ContainsThis("No error.", False)
        End Function

        ''' <summary>
        ''' True when any parameter field, including "_" fields and subreport parameters, has no
        ''' current value; a report without parameters gives False. Values are written into the
        ''' fields by Init, so the answer depends on whether Init has run.
        ''' </summary>
        Public Function HasMissingParameterValues() As Boolean
            Dim Parameters As CrystalDecisions.Shared.ParameterFields = CrystalReport.ParameterFields
            For Index As Integer = 0 To Parameters.Count - 1
                If Parameters(Index).CurrentValues.Count = 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Replaces three recognised failures with a new exception carrying user-facing text,
        ''' thrown from here without the original as inner exception. For any other exception it
        ''' returns False, and the caller then rethrows the original.
        ''' </summary>
        Private Function HandleException(ByVal Ex As Exception) As Boolean
            If IsNoError(Ex) Then
                Throw New Exception("Unable to print or export report.  Try again.")
            ElseIf Ex.Message.ContainsThis("Load report failed.", True) Then
                ' The report path is included in quotes when settings are available.
                Throw New Exception("Could not load report from file" & If(m_ReportSettings Is Nothing, "", " """ & m_ReportSettings.ReportPath & """") & ".  The file may be open in another program, or may not have the right file permissions.")
            ElseIf Ex.Message.ContainsThis("Unable to start the print job.", True) Then
                Throw New Exception("Print was cancelled or an error occurred during printing.")
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Loads each *.rpt file directly in the directory (not in subdirectories), points its
        ''' tables at the session's data and asks Crystal to verify the database. Each document is
        ''' closed and disposed in Finally; an exception from one file ends the loop and propagates.
        ''' A missing directory is only logged.
        ''' </summary>
        Public Shared Sub VerifyDatabase(ByVal Session As Session, ByVal ReportDirectory As String)
            If DirExists(ReportDirectory) Then
                For Each File As FileInfo In (New DirectoryInfo(ReportDirectory)).GetFiles("*.rpt")
                    Dim CrystalRep As New ReportDocument
                    Try
                        CrystalRep.Load(File.FullName)
                        SetTablesRecursive(Session, CrystalRep)
                        CrystalRep.VerifyDatabase()
                    Finally
                        CrystalRep.Close()
                        CrystalRep.Dispose()
                    End Try
                Next
            Else
                ErrorLog.MsgLog(ReportDirectory.QuotedText("""", False, False) & " directory not found in Report_VerifyDatabase.", Nothing, "")
            End If
        End Sub

        ''' <summary>
        ''' Reads through m_ReportSettings, so it is only usable once InitByReportSettings has
        ''' assigned the settings.
        ''' </summary>
        Public ReadOnly Property Session As Session
            Get
                Return m_ReportSettings.Session
            End Get
        End Property

        Public ReadOnly Property ReportSettings() As ReportSettings
            Get
                Return m_ReportSettings
            End Get
        End Property

        Private ReadOnly Property IReport_ReportSettings() As IReportSettings Implements IReport.ReportSettings
            Get
                Return Me.ReportSettings
            End Get
        End Property

        ''' <summary>
        ''' The underlying document, Nothing after Close.
        ''' </summary>
        Public ReadOnly Property CrystalReport() As ReportDocument
            Get
                Return CrystalRep
            End Get
        End Property

        ''' <summary>
        ''' Typed as Object so the interface does not depend on the Crystal types.
        ''' </summary>
        Private ReadOnly Property CrystalReportObject As Object Implements IReport.CrystalReport
            Get
                Return CrystalRep
            End Get
        End Property

        ''' <summary>
        ''' Feeds the "_asofdate" parameter at Init; an "As Of" criterion processed during Init
        ''' replaces the value set here.
        ''' </summary>
        Public Property AsOfDate() As Date
            Get
                Return m_AsOfDate
            End Get
            Set(ByVal Value As Date)
                m_AsOfDate = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the value as given; only InitByReportSettings substitutes an empty
        ''' collection for Nothing, and GetCriteriaSelectionFormula calls members on this
        ''' collection.
        ''' </summary>
        Public Property Criteria As RptCriteria
            Get
                Return m_Criteria
            End Get
            Set(value As RptCriteria)
                m_Criteria = value
            End Set
        End Property

        Private Property IReport_Criteria As IRptCriteria Implements IReport.Criteria
            Get
                Return Criteria
            End Get
            Set(value As IRptCriteria)
                ' CType throws InvalidCastException when the value is an IRptCriteria that is not
                ' an RptCriteria.
                Criteria = CType(value, RptCriteria)
            End Set
        End Property

        ''' <summary>
        ''' Extra Crystal formula text AND-ed after the report's own filter and the criteria formula
        ''' when Init composes them.
        ''' </summary>
        Public Property SelectionFormula() As String
            Get
                Return m_SelectionFormula
            End Get
            Set(ByVal Value As String)
                m_SelectionFormula = Value
            End Set
        End Property

        Private Shared Function GetValue(ByVal Connect As String, ByVal Key As String) As String
            'Returns the value of a key-value in a connection string.
            Dim Start As Integer
            Dim Value As String

            Start = InStr(1, Connect, Key, vbTextCompare)
            If Start = 0 Then
                Value = ""
            Else
                Value = Mid(Connect, Start + Len(Key) + 1)

                Start = InStr(Value, ";")
                If Start > 0 Then Value = Left(Value, Start - 1)
            End If
            Return Value
        End Function

        ''' <summary>
        ''' Walks the ReportParameters rows in order and, for each row whose Name has a criterion,
        ''' adds a Crystal condition on the row's DBField, AND-ed with the earlier ones, while
        ''' building the readable summary saved to m_CriteriaSelectionText. For Amount "Between" 10
        ''' and 20 (type Float) then Code "IN" "A, B", the formula is "{T.Amount}&gt;=10 AND
        ''' {T.Amount}&lt;=20 AND {T.Code} in ['A','B']" and the text "Amount between 10 and 20 and
        ''' Code in (A, B)".
        ''' </summary>
        Private Function GetCriteriaSelectionFormula() As String
            Dim SelectionFormula As String = ""
            Dim CriteriaSelectionText As String = ""

            Dim Criterion As RptCriterion
            Dim SYear As Integer, SWeek As Integer, SMonth As Integer, SQuarter As Integer
            Dim StartOfWeek As Date, EndOfWeek As Date

            For Each ParameterRow As DataRow In Me.ReportSettings.ReportParameters.Rows
                If m_Criteria.ContainsCriterion(CStr2(ParameterRow("Name"))) Then
                    Criterion = m_Criteria.GetCriterion(CStr2(ParameterRow("Name")))
                    ' A criterion with relation "All" adds no condition.
                    If Criterion.Relation <> REL_ALL_TEXT Then
                        If SelectionFormula <> "" Then
                            'The result of a series of SelectionFormulas under the same group should be
                            '   AND of each of them.
                            CriteriaSelectionText &= " and "
                            SelectionFormula &= " AND "
                        Else
                            ' The first real condition resets the summary, discarding an "All"
                            ' written by an earlier row.
                            CriteriaSelectionText = ""
                        End If
                        ' NOT IN opens "NOT (" here; the matching ")" is added after the value
                        ' list.
                        SelectionFormula &= If(Criterion.Relation = REL_NOTIN, "NOT (", "")

                        ' These relations write complete expressions that name the field
                        ' themselves, often twice, so the leading "{field}" is skipped; every
                        ' other relation starts with the field and then appends an operator or
                        ' range.
                        If Not Common.IsIn(Criterion.Relation, REL_TQ, REL_TM, REL_TY, REL_LQ, REL_LY, REL_SW, REL_SM, REL_SQ, REL_SY) Then
                            SelectionFormula &= "{" & ParameterRow.Field(Of String)("DBField") & "}"
                        End If


                        Select Case Criterion.Relation
                            ' Between and ">=" share the lower bound; Between then adds an upper
                            ' bound with "<=", so both ends are inclusive.
                            Case REL_BETWEEN_TEXT, REL_GE
                                CriteriaSelectionText &= Criterion.Field & If(Criterion.Relation = REL_BETWEEN_TEXT, String.Format(" between {0} and {1}", Criterion.Value1, Criterion.Value2), String.Format(" greater than or equal to {0}", Criterion.Value1))
                                SelectionFormula &= REL_GE
                                Me.Append(SelectionFormula, ParameterRow.Field(Of String)("Type"), Criterion.Value1)
                                If Criterion.Relation = REL_BETWEEN_TEXT Then
                                    SelectionFormula &= " AND {" & ParameterRow.Field(Of String)("DBField") & "}<="
                                    Me.Append(SelectionFormula, ParameterRow.Field(Of String)("Type"), Criterion.Value2)
                                End If
                            Case REL_EQ
                                CriteriaSelectionText &= Criterion.Field & String.Format(" equal to {0}", Criterion.Value1)
                                SelectionFormula &= REL_EQ
                                Me.Append(SelectionFormula, ParameterRow.Field(Of String)("Type"), Criterion.Value1)
                            Case REL_GT
                                CriteriaSelectionText &= Criterion.Field & String.Format(" greater than {0}", Criterion.Value1)
                                SelectionFormula &= REL_GT
                                Me.Append(SelectionFormula, ParameterRow.Field(Of String)("Type"), Criterion.Value1)
                            Case REL_LT
                                CriteriaSelectionText &= Criterion.Field & String.Format(" less than {0}", Criterion.Value1)
                                SelectionFormula &= REL_LT
                                Me.Append(SelectionFormula, ParameterRow.Field(Of String)("Type"), Criterion.Value1)
                            Case REL_LE
                                CriteriaSelectionText &= Criterion.Field & String.Format(" less than or equal to {0}", Criterion.Value1)
                                SelectionFormula &= REL_LE
                                Me.Append(SelectionFormula, ParameterRow.Field(Of String)("Type"), Criterion.Value1)
                            Case REL_LIKE_TEXT
                                CriteriaSelectionText &= Criterion.Field & String.Format(" like {0}", Criterion.Value1)
                                ' The value is wrapped in "*" so it matches anywhere in the field:
                                ' "ab" becomes Like "*ab*", quoted by DBQuote for text types.
                                SelectionFormula &= " Like "
                                Me.Append(SelectionFormula, ParameterRow.Field(Of String)("Type"), "*" & Criterion.Value1 & "*")
                            Case REL_NOT
                                CriteriaSelectionText &= Criterion.Field & String.Format(" not equal to {0}", Criterion.Value1)
                                SelectionFormula &= REL_NOT
                                Me.Append(SelectionFormula, ParameterRow.Field(Of String)("Type"), Criterion.Value1)
                            Case REL_IN, REL_NOTIN
                                CriteriaSelectionText &= Criterion.Field & If(Criterion.Relation = REL_NOTIN, " not", "") & String.Format(" in ({0})", Criterion.Value1)
                                ' Value1 is a comma-separated list made into a Crystal array by
                                ' Field_CommaDelimited; the items are quoted as strings whatever
                                ' the row's Type is.
                                SelectionFormula &= " in " & Field_CommaDelimited(Criterion.Value1) & If(Criterion.Relation = REL_NOTIN, ")", "")
                            Case REL_TODAY_TEXT
                                CriteriaSelectionText &= Criterion.Field & " is Today"
                                SelectionFormula &= "=CurrentDate"
                            Case REL_BT
                                CriteriaSelectionText &= Criterion.Field & " Before Today"
                                SelectionFormula &= "<CurrentDate"
                            Case REL_TW
                                CriteriaSelectionText &= Criterion.Field & " in This Week"
                                ' Covers DayOfWeek 1 through 7 of the current week: when
                                ' DayOfWeek(CurrentDate) is 4 the range is CurrentDate-3 to
                                ' CurrentDate+3.
                                SelectionFormula &= " IN DateAdd('d',-1*DayOfWeek(CurrentDate)+1, CurrentDate) TO DateAdd('d',7-DayOfWeek(CurrentDate),CurrentDate)"
                            Case REL_TM
                                CriteriaSelectionText &= Criterion.Field & " in This Month"
                                SelectionFormula &= "YEAR({" & ParameterRow.Field(Of String)("DBField") & "}) = YEAR(CurrentDate) AND MONTH({" & ParameterRow.Field(Of String)("DBField") & "}) = MONTH(CurrentDate)"
                            Case REL_TQ
                                CriteriaSelectionText &= Criterion.Field & " in This Quarter"
                                SelectionFormula &= "YEAR({" & ParameterRow.Field(Of String)("DBField") & "}) = YEAR(CurrentDate) AND DatePart (""q"", {" & ParameterRow.Field(Of String)("DBField") & "}) = DatePart (""q"", CurrentDate)"
                            Case REL_TY
                                CriteriaSelectionText &= Criterion.Field & " in This Year"
                                SelectionFormula &= "YEAR({" & ParameterRow.Field(Of String)("DBField") & "}) = YEAR(CurrentDate)"
                            Case REL_LW
                                CriteriaSelectionText &= Criterion.Field & " in Last Week"
                                ' The previous seven days before this week's first day: when
                                ' DayOfWeek(CurrentDate) is 4 the range is CurrentDate-10 to
                                ' CurrentDate-4.
                                SelectionFormula &= " IN DateAdd('d', -1*DayOfWeek(CurrentDate)-6, CurrentDate) TO DateAdd('d', -DayOfWeek(CurrentDate), CurrentDate)"
                            Case REL_LM
                                CriteriaSelectionText &= Criterion.Field & " in Last Month"
                                ' LastFullMonth, and the WeekToDateFromSun, MonthToDate,
                                ' YearToDate, LastYearYTD and LastYearMTD names below, are
                                ' Crystal's built-in date ranges compared directly with the field.
                                SelectionFormula &= "=LastFullMonth"
                            Case REL_LQ
                                CriteriaSelectionText &= Criterion.Field & " in Last Quarter"
                                ' Last quarter is found by moving CurrentDate back one quarter, so
                                ' in the first quarter both the year and the quarter number come
                                ' from the previous year.
                                SelectionFormula &= "YEAR({" & ParameterRow.Field(Of String)("DBField") & "}) = YEAR(DateAdd (""q"", -1, CurrentDate)) AND DatePart (""q"", {" & ParameterRow.Field(Of String)("DBField") & "}) = DatePart (""q"", DateAdd (""q"", -1, CurrentDate))"
                            Case REL_LY
                                CriteriaSelectionText &= Criterion.Field & " in Last Year"
                                SelectionFormula &= "YEAR({" & ParameterRow.Field(Of String)("DBField") & "}) = YEAR(CurrentDate) - 1"
                            Case REL_SW                                'Specific Calendar Week
                                ' SYear and SWeek are filled from Value1 by WeekTryParse, with Now
                                ' passed as well; the range runs seven days from IsoWeekStart with
                                ' an exclusive upper bound, written as yyyy-MM-dd literals inside
                                ' CDate.
                                WeekTryParse(Now, Criterion.Value1, SYear, SWeek)
                                CriteriaSelectionText &= Criterion.Field & String.Format(" in {0}", Criterion.Value1)
                                StartOfWeek = IsoWeekStart(SYear, SWeek)
                                EndOfWeek = DateAdd("d", 7, StartOfWeek)
                                SelectionFormula &= "{" & ParameterRow.Field(Of String)("DBField") & "} >= CDate('" & Format(StartOfWeek, "yyyy-MM-dd") & "')" & " AND {" & ParameterRow.Field(Of String)("DBField") & "} < CDate('" & Format(EndOfWeek, "yyyy-MM-dd") & "')"
                            Case REL_SM                                'Specific Month
                                MonthTryParse(Now, Criterion.Value1, SYear, SMonth)
                                CriteriaSelectionText &= Criterion.Field & String.Format(" in {0}", Criterion.Value1)
                                ' The parsed year and month are embedded in the formula as plain
                                ' numbers.
                                SelectionFormula &= "YEAR({" & ParameterRow.Field(Of String)("DBField") & "}) = " & SYear & " AND DatePart (""m"", {" & ParameterRow.Field(Of String)("DBField") & "}) = " & SMonth
                            Case REL_SQ                                'Specific Quarter
                                QuarterTryParse(Now, Criterion.Value1, SYear, SQuarter)
                                CriteriaSelectionText &= Criterion.Field & String.Format(" in {0}", Criterion.Value1)
                                SelectionFormula &= "YEAR({" & ParameterRow.Field(Of String)("DBField") & "}) = " & SYear & " AND DatePart (""q"", {" & ParameterRow.Field(Of String)("DBField") & "}) = " & SQuarter
                            Case REL_SY                                'Specific Year
                                YearTryParse(Now, Criterion.Value1, SYear)
                                CriteriaSelectionText &= Criterion.Field & String.Format(" in {0}", Criterion.Value1)
                                SelectionFormula &= "YEAR({" & ParameterRow.Field(Of String)("DBField") & "}) = " & SYear
                            Case REL_WTD
                                CriteriaSelectionText &= Criterion.Field & " in Week-to-date"
                                SelectionFormula &= "=WeekToDateFromSun"
                            Case REL_MTD
                                CriteriaSelectionText &= Criterion.Field & " in Month-to-date"
                                SelectionFormula &= "=MonthToDate"
                            Case REL_YTD
                                CriteriaSelectionText &= Criterion.Field & " in Year-to-date"
                                SelectionFormula &= "=YearToDate"
                            Case REL_LYTD
                                CriteriaSelectionText &= Criterion.Field & " in Last Year-to-date"
                                SelectionFormula &= "=LastYearYTD"
                            Case REL_LYMTD
                                CriteriaSelectionText &= Criterion.Field & " in Last Year Month-to-date"
                                SelectionFormula &= "=LastYearMTD"
                        End Select

                    Else
                        ' "All" is shown as the summary only while no real condition has been
                        ' added.
                        If SelectionFormula = "" Then CriteriaSelectionText = REL_ALL_TEXT
                    End If
                End If
            Next

            ' Saved for the "_selections" parameter that SetParameters fills afterwards in Init.
            m_CriteriaSelectionText = CriteriaSelectionText

            Return SelectionFormula
        End Function

        ''' <summary>
        ''' Turns a user list into a Crystal string array: "A , B,C" becomes "['A','B','C']" and a
        ''' single "X" becomes "['X']". Spaces next to commas are removed repeatedly until none
        ''' remain, while spaces inside an item are kept.
        ''' </summary>
        Private Function Field_CommaDelimited(ByVal Value As String) As String
            Value = Trim(Value)
            'Quotes inside a value are doubled so the value cannot end the formula string
            Value = Replace(Value, "'", "''")
            'Remove all extra spaces between commas
            Do While String_Contains(Value, ", ", CompareMethod.Text) Or String_Contains(Value, " ,", CompareMethod.Text)
                Value = Replace(Replace(Value, ", ", ","), " ,", ",")
            Loop
            Return "['" & Replace(Value, ",", "','") & "']"
        End Function

        ''' <summary>
        ''' Appends Value to Data as a formula literal chosen by DataType, the row's Type column.
        ''' Date types become Date(yyyy,M,d) with unpadded month and day, text and identifier types
        ''' go through DBQuote, and anything else is written raw, with a blank value written as "0"
        ''' so an expression such as "{T.Qty}&gt;=" still gets an operand.
        ''' </summary>
        Private Sub Append(ByRef Data As String, ByVal DataType As String, ByVal Value As Object)
            Select Case DataType
                Case TYPE_DATE
                    Data &= "Date(" & Format(CDate(Value), "yyyy,M,d)")
                Case TYPE_ASOF
                    ' Side effect: an "As Of" row also becomes the report's as-of date, which
                    ' later fills "_asofdate".
                    m_AsOfDate = CDate(Value)
                    Data &= "Date(" & Format(CDate(Value), "yyyy,M,d)")
                Case TYPE_TEXT, TYPE_CUSTID, TYPE_CUSTTYPE, TYPE_QUOTE, TYPE_ORDER,
                        TYPE_PICKLIST, TYPE_PRODID, TYPE_VENDID, TYPE_GLACCTID, TYPE_PRODCLS,
                        TYPE_PRODTYPE, TYPE_WH, TYPE_JOB, TYPE_ISSUE, TYPE_PO, TYPE_RFQ, TYPE_SALPERSID, TYPE_SHIPMENT
                    Data &= DBQuote(CStr(Value), True)
                Case Else
                    If CStr2(Value) = "" Then
                        Data &= "0"
                    Else
                        Data &= CStr(Value)
                    End If
            End Select
        End Sub


        ''' <summary>
        ''' The message names both the company report directory and the configured custom report
        ''' directory as places to save the file.
        ''' </summary>
        Private Function Msg_ReportFileNotFound(ByVal Session As Session, ByVal Filename As String, ByVal ReportID As String) As String
            Return "The report file " & Filename.QuotedText & " for report " & ReportID.QuotedText & " cannot be found." & vbCrLf & vbCrLf & "Please save the report file in the " & Session.Company.ReportDirectory.QuotedText & " directory" & vbCrLf & "or the " & Session.Application.Configuration.GetCustomReportDirectory.QuotedText & " directory." & vbCrLf & vbCrLf & "Report cancelled."
        End Function

        ''' <summary>
        ''' Can be called more than once: after the first call CrystalRep is Nothing and nothing
        ''' happens. Finally clears the field even if Close or Dispose throws, and any member that
        ''' reads the document afterwards has nothing to work on.
        ''' </summary>
        Public Sub Close()
            Try
                If CrystalRep IsNot Nothing Then
                    CrystalRep.Close()
                    CrystalRep.Dispose()
                End If
            Finally
                CrystalRep = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Closes the document only on the first call with disposing True; disposedValue is set to
        ''' True even when disposing is False.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    'Dispose of objects used by this class.
                    Me.Close()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Landscape and Portrait can both be False when the report uses its default orientation;
        ''' PrintReport then leaves the orientation unchanged and sizes the paper as portrait.
        ''' </summary>
        Public ReadOnly Property Landscape As Boolean Implements IReport.Landscape
            Get
                Return CrystalReport.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Landscape
            End Get
        End Property

        Public ReadOnly Property Portrait As Boolean Implements IReport.Portrait
            Get
                Return CrystalReport.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Portrait
            End Get
        End Property

    End Class

End Namespace
