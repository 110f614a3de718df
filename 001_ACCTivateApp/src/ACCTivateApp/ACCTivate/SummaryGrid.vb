' Shows a query's data as a DevExpress pivot grid with a chart bound to it, and turns the pivot
' layout into SQL. PopulateColumns builds hidden data-area fields from the schema, and each
' field's FieldName encodes "column,SummaryType[,GroupInterval]" while its Name adds a "field,"
' prefix. WriteDefinition, LoadLayout and FindPivotGridField depend on that encoding to save and
' restore layouts as XML, and GetDatasetSql uses the same FieldNames as the aliases of its result
' columns. LockedMode and ShowAsChart both lead to UpdateUI, which rearranges the grid, splitters
' and chart panel. UI handlers report their exceptions through ExceptionThrownByEventHandler
' instead of throwing, and layout edits raise RefreshData so the host can run the query again.
Imports DevExpress.XtraPivotGrid
Imports DevExpress.Data.PivotGrid
Imports DevExpress.Utils.Menu
Imports System.Xml

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Implements IQueryGrid, so a host can drive it through SetDataSource, ResetGrid, PopulateColumns,
''' LoadLayout, WriteDefinition and GetDatasetSql. The other public members are specific to the
''' pivot and chart view.
''' </summary>
Public Class SummaryGrid
    Implements IQueryGrid

    ''' <summary>
    ''' Raised with the exception that a menu callback or control event handler caught, so the host
    ''' decides how to report it.
    ''' </summary>
    Public Event ExceptionThrownByEventHandler(ByVal Ex As Object)
    ''' <summary>
    ''' Raised when a field changes area, when an unbound expression changes, or when the prefilter
    ''' changes. Each of these changes the SQL that GetDatasetSql would build, so the host is
    ''' expected to query again.
    ''' </summary>
    Public Event RefreshData()

    ''' <summary>
    ''' Backing field for LockedMode. UpdateUI reads it to choose the control arrangement and the
    ''' customization permissions.
    ''' </summary>
    Private m_Locked As Boolean
    ''' <summary>
    ''' Backing field for ShowAsChart. It also decides whether WriteDefinition writes the chart XML
    ''' and the chart data options.
    ''' </summary>
    Private m_ShowAsChart As Boolean

    ''' <summary>
    ''' When True, the area, expression and prefilter handlers do not raise RefreshData.
    ''' </summary>
    Private m_IgnoreEvents As Boolean

    ''' <summary>
    ''' The field that the last value context menu was opened for. PivotGrid_PopupMenuShowing sets
    ''' it, and each menu callback acts on it and then sets it back to Nothing.
    ''' </summary>
    Private PopupPivotField As PivotGridField

    ''' <summary>
    ''' Any exception during construction is logged and then rethrown, so the control is never
    ''' returned half built.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()

            ' The localizer is assigned to the library's shared Active property, so it applies to
            ' every pivot grid in the process, not only to this one.
            DevExpress.XtraPivotGrid.Localization.PivotGridLocalizer.Active = _
                New OurPivotGridLocalizer()

            ' Places the pivot grid's field customization list in the left panel of
            ' PivotGridSplitter, which UpdateUI shows only in unlocked mode.
            PivotGrid.FieldsCustomization(PivotGridSplitter.Panel1)
            PivotGrid.OptionsBehavior.HorizontalScrolling = DevExpress.XtraPivotGrid.PivotGridScrolling.Control
            PivotGrid.OptionsView.ShowColumnGrandTotalHeader = False
            PivotGrid.OptionsView.ShowRowGrandTotals = False
            PivotGrid.OptionsView.ShowRowTotals = False
            ' With SelectionOnly off, the chart gets every cell, not just the selection. This
            ' matters because AddColumn moves the cell selection.
            PivotGrid.OptionsChartDataSource.SelectionOnly = False

        Catch ex As Exception
            ' Logs with an empty third argument, then the bare Throw keeps the original stack
            ' trace for the caller.
            ErrorLog.MsgLog("SummaryGrid.New", ex, "")
            Throw
        End Try
    End Sub

    Public Property LockedMode() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal Value As Boolean)
            ' The early exit keeps UpdateUI, which moves controls between parents, from running
            ' when the value does not change.
            If m_Locked = Value Then Exit Property
            m_Locked = Value
            UpdateUI()
        End Set
    End Property

    Public Property ShowAsChart() As Boolean
        Get
            Return m_ShowAsChart
        End Get
        Set(ByVal Value As Boolean)
            ' As with LockedMode, UpdateUI runs only on a real change.
            If m_ShowAsChart = Value Then Exit Property
            m_ShowAsChart = Value
            UpdateUI()
        End Set
    End Property

    ''' <summary>
    ''' Replaces the chart control with a freshly configured one instead of clearing the old one.
    ''' Any series, diagram or labels loaded from a layout are discarded. The new chart takes the
    ''' old one's location, size, tab index and parent before the old one is detached and disposed.
    ''' The new chart gets no data source here; PopulateColumns and LoadLayout bind it to the pivot
    ''' grid afterwards.
    ''' </summary>
    Private Sub ResetChart()

        ' Clearing these boxes runs their CheckedChanged handlers while the old chart still
        ' exists. ProvideDataByColumns becomes False and the old chart's labels are hidden.
        FromColumnsCheck.Checked = False
        ShowLabelsCheck.Checked = False

        Dim SideBySideBarSeriesLabel1 As DevExpress.XtraCharts.SideBySideBarSeriesLabel = New DevExpress.XtraCharts.SideBySideBarSeriesLabel()
        Dim NewChart As New DevExpress.XtraCharts.ChartControl
        ' Property changes between BeginInit and EndInit are applied together when EndInit runs at
        ' the end of the method.
        CType(NewChart, System.ComponentModel.ISupportInitialize).BeginInit()

        '
        'Chart
        '
        NewChart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        NewChart.Legend.MaxHorizontalPercentage = 30.0R
        NewChart.Location = Chart.Location
        NewChart.LookAndFeel.UseDefaultLookAndFeel = False
        NewChart.LookAndFeel.UseWindowsXPTheme = True
        NewChart.Name = "Chart"
        NewChart.OptionsPrint.ImageFormat = DevExpress.XtraCharts.Printing.PrintImageFormat.Metafile
        NewChart.OptionsPrint.SizeMode = DevExpress.XtraCharts.Printing.PrintSizeMode.[Stretch]
        ' An empty series array, so the chart's series come only from SeriesTemplate once it is
        ' bound to the pivot grid.
        NewChart.SeriesSerializable = New DevExpress.XtraCharts.Series(-1) {}
        SideBySideBarSeriesLabel1.LineVisibility = DevExpress.Utils.DefaultBoolean.[True]
        SideBySideBarSeriesLabel1.ResolveOverlappingMode = DevExpress.XtraCharts.ResolveOverlappingMode.[Default]
        NewChart.SeriesTemplate.Label = SideBySideBarSeriesLabel1
        ' Labels start hidden, which matches the ShowLabelsCheck box that was just cleared.
        NewChart.SeriesTemplate.LabelsVisibility = DevExpress.Utils.DefaultBoolean.[False]
        NewChart.Size = Chart.Size
        NewChart.TabIndex = Chart.TabIndex

        ' The new chart joins the old chart's container before the old one leaves it, so the
        ' container is never empty.
        NewChart.Parent = Chart.Parent
        NewChart.Visible = True

        Chart.Parent = Nothing
        Chart.Dispose()
        ' Every other member reaches the chart through this field, so it must point at the new
        ' control before EndInit and before any later binding.
        Chart = NewChart

        CType(NewChart, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    ''' <summary>
    ''' The raw data source object. The DataTable property below narrows it to a table.
    ''' </summary>
    Public ReadOnly Property DataSource() As Object
        Get
            Return PivotGrid.DataSource
        End Get
    End Property

    ''' <summary>
    ''' Only assigns the data source. The fields stay as they are, so callers that need fields
    ''' matching a new schema call PopulateColumns afterwards.
    ''' </summary>
    Public Sub SetDataSource(ByVal Value As Object, ByVal Refresh As Boolean) Implements IQueryGrid.SetDataSource
        PivotGrid.DataSource = Value
    End Sub

    ''' <summary>
    ''' Gives the table behind the data source when it is a DataTable or a DataView. For any other
    ''' source it returns Nothing, and then PopulateColumns builds no fields and GetFieldDataType
    ''' returns Object.
    ''' </summary>
    Public ReadOnly Property DataTable() As DataTable
        Get
            If TypeOf PivotGrid.DataSource Is DataTable Then
                Return PivotGrid.DataSource
            ElseIf TypeOf PivotGrid.DataSource Is DataView Then
                Return CType(PivotGrid.DataSource, DataView).Table
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The type of the field's column in the source table, Object where there is no such column.
    ''' </summary>
    Private Function GetFieldDataType(ByVal Field As PivotGridField) As Type
        Dim Table As DataTable = DataTable
        ' When the result is Object, Convert.ChangeType in LoadLayout leaves a summary filter
        ' bound as the string read from XML.
        If Table Is Nothing OrElse Not Table.Columns.Contains(Field.FieldName) Then Return GetType(Object)
        Return Table.Columns(Field.FieldName).DataType
    End Function

    ''' <summary>
    ''' Clears the chart first, then detaches the data before removing the fields, so no field
    ''' removal happens while data is bound.
    ''' </summary>
    Public Sub ResetGrid() Implements IQueryGrid.ResetGrid
        ResetChart()

        PivotGrid.DataSource = Nothing
        PivotGrid.Fields.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds every field from the current data table's columns. The schema and data source are
    ''' captured before ResetGrid clears them. The outer Finally puts the data source back and
    ''' rebinds the chart even when building a field throws.
    ''' </summary>
    Public Sub PopulateColumns() Implements IQueryGrid.PopulateColumns

        ' This must be read before ResetGrid, because DataTable is derived from
        ' PivotGrid.DataSource, which ResetGrid sets to Nothing.
        Dim Schema As DataTable = DataTable

        Dim DataSourceObj As Object = PivotGrid.DataSource

        ResetGrid()

        Try
            ' BeginUpdate and EndUpdate wrap the field additions so the grid does not recalculate
            ' after each one; EndUpdate runs in the inner Finally.
            PivotGrid.BeginUpdate()
            Try
                If Schema IsNot Nothing Then
                    For Each DataColumn As DataColumn In Schema.Columns
                        Dim PivotField As PivotGridField
                        Dim FriendlyName As String = GenerateFriendlyName(DataColumn.ColumnName)
                        ' Both row count column names produce one field with FieldName
                        ' "__RowCount,Sum". PivotFieldName keeps only the text before the first
                        ' comma and then appends the summary type.
                        If DataColumn.ColumnName = "__RowCount" OrElse DataColumn.ColumnName = "__RowCount,Sum" Then
                            PivotField = NewPivotField(DataColumn.ColumnName, "Count", PivotSummaryType.Sum)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0"
                            PivotGrid.Fields.Add(PivotField)
                        ElseIf DataColumn.DataType Is GetType(System.String) Then
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName, PivotSummaryType.Custom)
                            PivotGrid.Fields.Add(PivotField)
                            ' NewPivotField stores Average on Count fields while the FieldName
                            ' keeps ",Count". GetSummaryType and WriteDefinition read the type
                            ' from the FieldName.
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Count)", PivotSummaryType.Count)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0"
                            PivotGrid.Fields.Add(PivotField)
                        ElseIf DataColumn.DataType Is GetType(System.Int32) Or _
                               DataColumn.DataType Is GetType(System.Int64) Then
                            ' Integer columns get six fields: Custom, Count, Sum, Avg, Min and
                            ' Max. All of them are formatted as whole numbers.
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName, PivotSummaryType.Custom)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Count)", PivotSummaryType.Count)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Sum)", PivotSummaryType.Sum)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Avg)", PivotSummaryType.Average)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0"
                            ' The Avg field is computed from the same column's Sum and Count
                            ' fields, using their FieldNames. The 1.0 factor makes the sum
                            ' fractional before dividing, so Sum 7 and Count 2 give 3.5.
                            PivotField.UnboundExpression = "1.0 * [" & DataColumn.ColumnName & ",Sum] / [" & DataColumn.ColumnName & ",Count]"
                            PivotGrid.Fields.Add(PivotField)
                            ' UnboundType is set only after the field is in the collection, the
                            ' same order LoadLayout and AddColumn use. The Average summary type is
                            ' what lets PopupMenuShowing and WriteDefinition tell this generated
                            ' unbound field apart from a user-added one.
                            PivotField.UnboundType = DevExpress.Data.UnboundColumnType.Object
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Min)", PivotSummaryType.Min)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Max)", PivotSummaryType.Max)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0"
                            PivotGrid.Fields.Add(PivotField)
                        ElseIf DataColumn.DataType Is GetType(System.Decimal) Or _
                               DataColumn.DataType Is GetType(System.Double) Or _
                               DataColumn.DataType Is GetType(System.Single) Then
                            ' Decimal, Double and Single columns get the same six fields as
                            ' integers, shown with four decimal places.
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName, PivotSummaryType.Custom)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0.0000"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Count)", PivotSummaryType.Count)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0.0000"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Sum)", PivotSummaryType.Sum)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0.0000"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Avg)", PivotSummaryType.Average)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0.0000"
                            ' Here the sum is already fractional, so the quotient needs no 1.0
                            ' factor. Sum 7.5 and Count 3 give 2.5.
                            PivotField.UnboundExpression = "[" & DataColumn.ColumnName & ",Sum] / [" & DataColumn.ColumnName & ",Count]"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField.UnboundType = DevExpress.Data.UnboundColumnType.Object
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Min)", PivotSummaryType.Min)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0.0000"
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Max)", PivotSummaryType.Max)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotField.CellFormat.FormatString = "0.0000"
                            PivotGrid.Fields.Add(PivotField)
                        ElseIf DataColumn.DataType Is GetType(System.Boolean) Then
                            ' A Boolean column gets only the Custom field.
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName, PivotSummaryType.Custom)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            PivotGrid.Fields.Add(PivotField)
                        ElseIf DataColumn.DataType Is GetType(System.DateTime) Then
                            ' A DateTime column gets a raw Custom field plus one field per group
                            ' interval. For "Shipped" the FieldNames are "Shipped,Custom",
                            ' "Shipped,Custom,Date", "Shipped,Custom,DateMonth",
                            ' "Shipped,Custom,DateQuarter" and "Shipped,Custom,DateYear", so each
                            ' field has its own Name for lookups. Columns of other types, such as
                            ' Byte or Guid, get no field.
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName, PivotSummaryType.Custom)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Day)", PivotSummaryType.Custom, PivotGroupInterval.Date)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Month)", PivotSummaryType.Custom, PivotGroupInterval.DateMonth)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Quarter)", PivotSummaryType.Custom, PivotGroupInterval.DateQuarter)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                            PivotGrid.Fields.Add(PivotField)
                            PivotField = NewPivotField(DataColumn.ColumnName, FriendlyName & " (Year)", PivotSummaryType.Custom, PivotGroupInterval.DateYear)
                            PivotField.CellFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                            PivotGrid.Fields.Add(PivotField)
                        End If
                    Next
                End If
            Finally
                PivotGrid.EndUpdate()
            End Try

        Finally
            ' Restores the source captured before ResetGrid, including when a field could not be
            ' built, and then rebinds the chart to the rebuilt grid.
            PivotGrid.DataSource = DataSourceObj
            Chart.DataSource = PivotGrid
        End Try

    End Sub

    ''' <summary>
    ''' Builds a hidden data-area field. For ("Qty", "Qty (Count)", Count) the result has FieldName
    ''' "Qty,Count", Name "field,Qty,Count", Caption "Qty (Count)" and SummaryType Average.
    ''' GetDatasetSql aliases its result columns with these same FieldNames.
    ''' </summary>
    Private Function NewPivotField(ByVal FieldName As String, _
                                   ByVal Caption As String, _
                                   ByVal SummaryType As PivotSummaryType, _
                                   Optional ByVal GroupInterval As PivotGroupInterval = PivotGroupInterval.[Default]) As PivotGridField
        Dim PivotField As New PivotGridField( _
            PivotFieldName(FieldName, SummaryType, GroupInterval), PivotArea.DataArea)
        ' The "field," prefix on Name is the key that the three-argument FindPivotGridField
        ' rebuilds from saved layout values.
        PivotField.Name = "field," & PivotField.FieldName
        PivotField.Caption = Caption
        ' Only Count is swapped, to Average; every other summary type is kept. The grid therefore
        ' averages the counts that the SQL has already computed.
        PivotField.SummaryType = If(SummaryType = PivotSummaryType.Count, _
                                          PivotSummaryType.Average, SummaryType)
        PivotField.GroupInterval = GroupInterval
        ' Generated fields start hidden until a loaded layout or the user places them in an area.
        PivotField.Visible = False
        Return PivotField
    End Function

    ''' <summary>
    ''' Applies an XML layout in two passes over the Pivot/Field elements. The first pass positions
    ''' the fields and recreates user unbound columns. The second pass links sort-by-summary fields
    ''' and summary filters, which can refer to fields that appear later in the XML. The data is
    ''' detached during the load, and the Finally binds the schema table again.
    ''' </summary>
    Public Sub LoadLayout(ByVal Nav As System.Xml.XPath.XPathNavigator) Implements IQueryGrid.LoadLayout

        Dim Columns As XPath.XPathNodeIterator
        Dim TempField As PivotGridField

        ' Captured before the data source is cleared below, since DataTable reads from it.
        Dim Schema As DataTable = DataTable

        Try
            ' Grid and chart are detached so that changes to individual fields do not recalculate
            ' against live data.
            PivotGrid.DataSource = Nothing
            Chart.DataSource = Nothing
            PivotGrid.BeginUpdate()
            Try

                ' The old criteria is cleared before the fields change. The layout's own criteria
                ' is assigned only after both passes.
                PivotGrid.Prefilter.CriteriaString = ""

                '
                'Allocate area indexes
                '
                Dim PivotGridAreas As New Dictionary(Of PivotArea, Integer)
                '
                'Create columns with indicated layout
                '
                For Each TempField In PivotGrid.Fields
                    ' Every field is first hidden with AreaIndex -1, so any field the layout does
                    ' not name stays hidden.
                    TempField.AreaIndex = -1
                Next
                Columns = Nav.Select("Pivot/Field")
                While Columns.MoveNext
                    Dim PivotFieldName As String = GetXPathValue(Columns.Current, "FieldName", Nothing)
                    Dim SummaryTypeString As String = GetXPathValue(Columns.Current, "SummaryType", Nothing)
                    Dim GroupIntervalString As String = GetXPathValue(Columns.Current, "GroupInterval", Nothing)
                    Dim WidthStr As String = GetXPathValue(Columns.Current, "Width", Nothing)
                    Dim AreaStr As String = GetXPathValue(Columns.Current, "Area", Nothing)
                    ' Area and AreaIndex are parsed without checks, so a missing or unknown value
                    ' throws out of the method after the Finally blocks have rebound the data.
                    Dim Area As PivotArea = [Enum].Parse(GetType(PivotArea), AreaStr)
                    Dim AreaIndexStr As String = GetXPathValue(Columns.Current, "AreaIndex", Nothing)
                    Dim AreaIndex As Integer = Integer.Parse(AreaIndexStr, System.Globalization.CultureInfo.InvariantCulture)
                    Dim SortOrderStr As String = GetXPathValue(Columns.Current, "SortOrder", Nothing)
                    Dim TopValueCountStr As String = GetXPathValue(Columns.Current, "TopValueCount", Nothing)
                    Dim UnboundTypeStr As String = GetXPathValue(Columns.Current, "UnboundType", Nothing)
                    Dim NameStr As String = GetXPathValue(Columns.Current, "Name", Nothing)

                    ' PivotGridAreas holds the next free index in each area, which closes gaps
                    ' left by hidden fields. Saved RowArea indexes 0, 3, 7 become 0, 1, 2. The
                    ' first is not yet in the dictionary, so it gets 0 and the next free index
                    ' becomes 1; then Min(1, 3) gives 1, and Min(2, 7) gives 2. Index -1 keeps the
                    ' field hidden and takes no slot.
                    If AreaIndex <> -1 Then
                        If PivotGridAreas.ContainsKey(Area) Then
                            AreaIndex = Math.Min(PivotGridAreas(Area), AreaIndex)
                        Else
                            AreaIndex = 0
                        End If
                        PivotGridAreas(Area) = AreaIndex + 1
                    End If

                    Dim PivotField As PivotGridField
                    ' An empty UnboundType means a generated field, which is found from its
                    ' column, summary type and group interval. WriteDefinition writes UnboundType
                    ' only for user-added unbound columns.
                    If UnboundTypeStr = "" Then
                        PivotField = FindPivotGridField(PivotFieldName, SummaryTypeString, GroupIntervalString)
                    Else
                        Dim UnboundType As DevExpress.Data.UnboundColumnType = [Enum].Parse(GetType(DevExpress.Data.UnboundColumnType), UnboundTypeStr)
                        ' A user column is matched by its stored layout Name, such as "Unbound
                        ' Column 1". When no such field exists, a new one is created and takes
                        ' that Name, caption and expression.
                        PivotField = PivotGrid.Fields.GetFieldByName(NameStr) 'search by layout field name (not schema field name)
                        If PivotField Is Nothing Then
                            PivotField = New PivotGridField()
                        End If
                        PivotField.Name = NameStr
                        PivotField.Caption = GetXPathValue(Columns.Current, "Caption", Nothing)
                        PivotField.UnboundExpression = GetXPathValue(Columns.Current, "UnboundExpression", Nothing)
                        PivotGrid.Fields.Add(PivotField)
                        ' As in PopulateColumns, UnboundType is set only once the field is in the
                        ' collection.
                        PivotField.UnboundType = UnboundType
                        PivotField.Options.ShowUnboundExpressionMenu = True
                    End If
                    ' A saved field whose column is no longer in the schema is not found and is
                    ' skipped, so its width, area and sort order are dropped.
                    If PivotField IsNot Nothing Then
                        ' Width is parsed with the invariant culture to match WriteDefinition's
                        ' output, and a missing Width throws.
                        PivotField.Width = Integer.Parse(WidthStr, System.Globalization.CultureInfo.InvariantCulture)
                        PivotField.Area = Area
                        PivotField.AreaIndex = AreaIndex
                        If SortOrderStr <> "" Then
                            PivotField.SortOrder = [Enum].Parse(GetType(PivotSortOrder), SortOrderStr)
                        End If
                        If TopValueCountStr <> "" Then
                            ' TopValueCount 0 means no value limit, both in the grid and in
                            ' GenerateRank.
                            PivotField.TopValueCount = CInt2(TopValueCountStr, 0)
                        End If
                    End If
                End While

                ' Second pass. Every field now has its final place, so references between fields
                ' can be resolved.
                Columns = Nav.Select("Pivot/Field")
                While Columns.MoveNext
                    Dim PivotFieldName As String = GetXPathValue(Columns.Current, "FieldName", Nothing)
                    Dim SummaryTypeString As String = GetXPathValue(Columns.Current, "SummaryType", Nothing)
                    Dim GroupIntervalString As String = GetXPathValue(Columns.Current, "GroupInterval", Nothing)
                    ' Uses the same three-part lookup as the first pass, so user unbound columns,
                    ' which are matched by Name there, are not found here.
                    Dim PivotField As PivotGridField = FindPivotGridField(PivotFieldName, SummaryTypeString, GroupIntervalString)
                    If PivotField IsNot Nothing Then
                        Dim SortInfoPivotName As String = GetXPathValue(Columns.Current, "SortBySummaryInfo/FieldName", Nothing)
                        If SortInfoPivotName <> "" And PivotField IsNot Nothing Then
                            Dim SortInfoPivotFieldSumType As String = GetXPathValue(Columns.Current, "SortBySummaryInfo/SummaryType", Nothing)
                            Dim SortInfoPivotFieldGrpIntval As String = GetXPathValue(Columns.Current, "SortBySummaryInfo/GroupInterval", Nothing)
                            ' The sort-by-summary target is saved as its own column, summary type
                            ' and interval, and is resolved with the same lookup. An unresolved
                            ' target leaves the sort unchanged.
                            Dim SortInfoPivotField As PivotGridField = FindPivotGridField(SortInfoPivotName, SortInfoPivotFieldSumType, SortInfoPivotFieldGrpIntval)
                            If SortInfoPivotField IsNot Nothing Then
                                PivotField.SortBySummaryInfo.Field = SortInfoPivotField
                            End If
                        End If

                        Dim SummaryFilterModeStr As String = GetXPathValue(Columns.Current, "SummaryFilter/Mode", Nothing)
                        If SummaryFilterModeStr <> "" Then
                            ' The summary filter mode is restored before its bounds. Bounds are
                            ' converted to the type GetFieldDataType gives for the field.
                            PivotField.SummaryFilter.Mode = [Enum].Parse(GetType(PivotSummaryFilterMode), SummaryFilterModeStr)
                            Dim SummaryFilterStartValueString As String = GetXPathValue(Columns.Current, "SummaryFilter/StartValue", Nothing)
                            Dim FieldType As Type = GetFieldDataType(PivotField)
                            If SummaryFilterStartValueString <> "" Then
                                If FieldType Is GetType(Date) Then
                                    Dim Dt As DateTime
                                    ' Date bounds are parsed with the invariant culture.
                                    ' WriteDefinition stores them in UTC sortable form with a
                                    ' trailing "Z". A bound that does not parse is left unset.
                                    If TryParseDate(SummaryFilterStartValueString, "", System.Globalization.CultureInfo.InvariantCulture, Dt) Then
                                        PivotField.SummaryFilter.StartValue = Dt
                                    End If
                                Else
                                    PivotField.SummaryFilter.StartValue = Convert.ChangeType(SummaryFilterStartValueString, FieldType, System.Globalization.CultureInfo.InvariantCulture)
                                End If
                            End If
                            ' The StartValue variable is reused to hold the EndValue text, and it
                            ' goes through the same date or ChangeType conversion.
                            SummaryFilterStartValueString = GetXPathValue(Columns.Current, "SummaryFilter/EndValue", Nothing)
                            FieldType = GetFieldDataType(PivotField)
                            If SummaryFilterStartValueString <> "" Then
                                If FieldType Is GetType(Date) Then
                                    Dim Dt As DateTime
                                    If TryParseDate(SummaryFilterStartValueString, "", System.Globalization.CultureInfo.InvariantCulture, Dt) Then
                                        PivotField.SummaryFilter.EndValue = Dt
                                    End If
                                Else
                                    PivotField.SummaryFilter.EndValue = Convert.ChangeType(SummaryFilterStartValueString, FieldType, System.Globalization.CultureInfo.InvariantCulture)
                                End If
                            End If
                        End If
                    End If
                End While

                ' Assigned after both passes, when every field the layout names has been created
                ' or placed.
                PivotGrid.Prefilter.CriteriaString = GetXPathValue(Nav, "Pivot/CriteriaString", Nothing)

                ' ProvideDataByColumns is read only when the layout's View element says Chart.
                ' This mirrors WriteDefinition, which writes it only when ShowAsChart is True.
                If GetXPathValue(Nav, "View", Nothing) = "Chart" Then
                    PivotGrid.OptionsChartDataSource.ProvideDataByColumns = _
                        CBoolean(GetXPathValue(Nav, "Pivot/OptionsChartDataSource/ProvideDataByColumns", Nothing), False, False)
                End If

                Dim ChartColumns As XPath.XPathNodeIterator = Nav.Select("Chart")
                If ChartColumns.MoveNext Then
                    ' The inner XML is the chart's own serialization from WriteDefinition. An
                    ' empty Chart element leaves the chart as it is.
                    Dim ChartDefinition As String = ChartColumns.Current.InnerXml
                    If ChartDefinition <> "" Then
                        Using str As New IO.MemoryStream
                            ' A UTF-8 declaration is written in front so the text is a standalone
                            ' XML document. The writer stays open while LoadFromStream reads,
                            ' because disposing it would also close the MemoryStream.
                            Using writer As IO.TextWriter = New IO.StreamWriter(str, System.Text.Encoding.UTF8)
                                writer.Write("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>")
                                writer.Write(ChartColumns.Current.InnerXml)
                                writer.Flush()

                                str.Flush()
                                ' The stream is rewound after writing; without this LoadFromStream
                                ' would start reading at the end and find nothing.
                                str.Seek(0, System.IO.SeekOrigin.Begin)
                                Chart.LoadFromStream(str)
                            End Using
                        End Using
                    End If
                End If
                ' Brings the check boxes in line with the loaded chart and chart options and turns
                ' on 3D rotation if the loaded diagram is 3D.
                RefreshUI()

            Finally
                Try
                    ' A FormatException from EndUpdate is ignored for the same reason the data
                    ' source assignment below ignores it.
                    PivotGrid.EndUpdate()
                Catch ex As System.FormatException
                End Try
            End Try

        Finally
            ' The schema table is bound again inside its own update block, so the grid
            ' recalculates once with the loaded layout.
            PivotGrid.BeginUpdate()
            Try
                Try
                    ' Binds the table captured at the start, or Nothing if the source was not a
                    ' table or view.
                    PivotGrid.DataSource = Schema
                Catch ex As System.FormatException
                    '
                    'When layout stored with old pivot grid invalid column type may be saved. In this case we fix the problem by
                    'temporary removing the data set.
                    '
                End Try
            Finally
                PivotGrid.EndUpdate()
            End Try

            ' The chart is bound again only after the grid has its data and layout.
            Chart.DataSource = PivotGrid
        End Try

    End Sub

    ''' <summary>
    ''' Linear search by Name, such as "field,Qty,Sum" or "Unbound Column 2". Returns the first
    ''' match, or Nothing.
    ''' </summary>
    Public Function FindPivotGridField(ByVal PivotFieldName As String) As PivotGridField
        For Each PivotField As PivotGridField In PivotGrid.Fields
            If PivotField.Name = PivotFieldName Then Return PivotField
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Turns the saved column, summary type and interval into a generated field's Name. ("Qty",
    ''' "Sum", "Default") looks up "field,Qty,Sum", and ("Shipped", "Custom", "DateMonth") looks up
    ''' "field,Shipped,Custom,DateMonth".
    ''' </summary>
    Private Function FindPivotGridField(ByVal FieldName As String, _
                                        ByVal SummaryTypeString As String, _
                                        ByVal GroupIntervalString As String) As PivotGridField

        ' The "__RowNumber" Count pair is mapped onto the "__RowCount,Sum" field that
        ' PopulateColumns creates for row counts.
        If FieldName = "__RowNumber" And SummaryTypeString = "Count" Then
            FieldName = "__RowCount"
            SummaryTypeString = "Sum"
        End If
        ' "Default", or no interval, is left out of the name. This matches PivotFieldName, which
        ' appends an interval only when it is not Default, even though WriteDefinition always
        ' writes one.
        If GroupIntervalString <> "" AndAlso GroupIntervalString <> "Default" Then
            FieldName = FieldName & "," & SummaryTypeString & "," & GroupIntervalString
        Else
            FieldName = FieldName & "," & SummaryTypeString
        End If

        Return PivotGrid.Fields.GetFieldByName("field," & FieldName)
    End Function

    ''' <summary>
    ''' Matches FieldName, the name used inside unbound expressions, rather than Name. Returns the
    ''' first match, or Nothing.
    ''' </summary>
    Private Function FindPivotGridFieldByFieldName(ByVal FieldName As String) As PivotGridField
        For Each PivotField As PivotGridField In PivotGrid.Fields
            If PivotField.FieldName = FieldName Then Return PivotField
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the text before the first comma of FieldName is kept, so a schema column that already
    ''' has a suffix is renamed cleanly. "Qty,Sum" with Count becomes "Qty,Count", and "Shipped"
    ''' with Custom and DateYear becomes "Shipped,Custom,DateYear".
    ''' </summary>
    Private Function PivotFieldName(ByVal FieldName As String, _
                                   ByVal SummaryType As PivotSummaryType, _
                                   Optional ByVal GroupInterval As PivotGroupInterval = PivotGroupInterval.[Default]) As String
        Return FieldName.Split(",")(0) & "," & SummaryType.ToString & If(GroupInterval = PivotGroupInterval.[Default], "", "," & GroupInterval.ToString)
    End Function

    ''' <summary>
    ''' Offered only for user unbound columns. The field is removed only when the user answers Yes.
    ''' </summary>
    Private Sub DeletePivotField(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If MsgBox("Are you sure you want to delete this field?", _
                MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, _
                Common.ProductName) = MsgBoxResult.Yes Then
                PivotGrid.Fields.Remove(PopupPivotField)
            End If
            ' Cleared whatever the answer, so a later callback cannot act on a stale field.
            PopupPivotField = Nothing
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes Child the only control in Parent and sizes it to Parent. The size is set before the
    ''' early exit, so a child that is already in place still gets resized. Controls that are
    ''' removed are not disposed, which lets UpdateUI place them somewhere else later.
    ''' </summary>
    Private Sub Reparent(ByVal Parent As Control, ByVal Child As Control)
        Child.Width = Parent.Width
        Child.Height = Parent.Height
        If Parent.Controls.Contains(Child) Then Exit Sub
        ' Removing from the end leaves the remaining indexes unchanged while the loop empties the
        ' collection.
        Do While Parent.Controls.Count > 0
            Parent.Controls.RemoveAt(Parent.Controls.Count - 1)
        Loop
        Child.Parent = Parent
    End Sub

    ''' <summary>
    ''' Arranges the controls for the four combinations of ShowAsChart and LockedMode, then sets the
    ''' grid's customization permissions and the chart controls' enabled state to match the lock.
    ''' </summary>
    Private Sub UpdateUI()
        '
        'Update control position/parent
        '
        Me.SuspendLayout()
        Try
            ' Chart and locked: only ChartPanel. Chart and unlocked: Splitter, with the field list
            ' and grid on the left and the chart on the right. Grid and locked: the bare grid.
            ' Grid and unlocked: the field list beside the grid.
            If m_ShowAsChart Then
                If m_Locked Then
                    Reparent(Me, ChartPanel)
                Else
                    Reparent(Me, Splitter)
                    Reparent(Splitter.Panel1, PivotGridSplitter)
                    Reparent(PivotGridSplitter.Panel2, PivotGrid)
                    Reparent(Splitter.Panel2, ChartPanel)
                End If
            Else
                If m_Locked Then
                    Reparent(Me, PivotGrid)
                Else
                    Reparent(Me, PivotGridSplitter)
                    Reparent(PivotGridSplitter.Panel2, PivotGrid)
                End If
            End If

            ' When locked, ChartBottomPanel moves up over ChartTopPanel. When unlocked it starts
            ' just below it. With ChartPanel 400 high and a top panel at 0 with height 30, the
            ' bottom panel is 30 to 400 unlocked and 0 to 400 locked.
            If m_Locked Then
                ChartBottomPanel.Top = ChartTopPanel.Top
            Else
                ChartBottomPanel.Top = ChartTopPanel.Top + ChartTopPanel.Height
            End If
            ChartBottomPanel.Height = ChartPanel.Height - ChartBottomPanel.Top
        Finally
            Me.ResumeLayout()
        End Try


        ' Locking turns off every way to rearrange, sort, filter or hide fields, so the displayed
        ' layout cannot change.
        PivotGrid.OptionsCustomization.AllowDrag = Not m_Locked
        PivotGrid.OptionsCustomization.AllowHideFields = If(m_Locked, DevExpress.XtraPivotGrid.AllowHideFieldsType.Never, DevExpress.XtraPivotGrid.AllowHideFieldsType.Always)
        PivotGrid.OptionsCustomization.AllowSort = Not m_Locked
        PivotGrid.OptionsCustomization.AllowSortBySummary = Not m_Locked
        PivotGrid.OptionsCustomization.AllowPrefilter = Not m_Locked
        PivotGrid.OptionsCustomization.AllowDragInCustomizationForm = Not m_Locked
        PivotGrid.OptionsCustomization.AllowFilter = Not m_Locked

        ' Disabling ChartPanel and both check boxes keeps the chart and its data options fixed
        ' while locked.
        ChartPanel.Enabled = Not m_Locked
        FromColumnsCheck.Enabled = Not m_Locked
        ShowLabelsCheck.Enabled = Not m_Locked
    End Sub

    Private Sub UpdateDiagram()
        ' Only 3D diagrams can rotate at run time; 2D diagrams are left as they are.
        If TypeOf Chart.Diagram Is DevExpress.XtraCharts.Diagram3D Then
            CType(Chart.Diagram, DevExpress.XtraCharts.Diagram3D).RuntimeRotation = True
        End If
    End Sub

    Private Sub RefreshUI()
        '
        'Update control contents
        '
        FromColumnsCheck.Checked = PivotGrid.OptionsChartDataSource.ProvideDataByColumns
        ' Setting Checked runs the CheckedChanged handlers, which write the same values back to
        ' the grid and chart.
        ShowLabelsCheck.Checked = (Chart.SeriesTemplate.LabelsVisibility = DevExpress.Utils.DefaultBoolean.[True])
        UpdateDiagram()
    End Sub

    Public Sub ShowPrintPreview()
        ' Previews whichever view is showing: the chart in chart mode, otherwise the grid.
        If m_ShowAsChart Then
            Chart.ShowPrintPreview()
        Else
            PivotGrid.ShowPrintPreview()
        End If
    End Sub

    Public Sub ExportGridToXlsx(ByVal Filepath As String)
        ' Exports the grid whatever ShowAsChart is.
        PivotGrid.ExportToXlsx(Filepath)
    End Sub

    Public Sub ExportChartToXlsx(ByVal Filepath As String)
        ' Does nothing unless the chart is showing.
        If m_ShowAsChart Then
            Chart.ExportToXlsx(Filepath)
        End If
    End Sub

    ''' <summary>
    ''' Adds a visible user unbound column to the data area and opens the expression editor for it.
    ''' The loop picks the first "Unbound Column N" Name not in use. With Names 1 and 2 taken, i
    ''' becomes 3 and the caption is "New Column 3".
    ''' </summary>
    Public Sub AddColumn()
        Dim DataField As New PivotGridField()

        Dim i As Integer = 1
        Do While True
            Dim CaptionStr As String = "Unbound Column " & i
            If PivotGrid.Fields.GetFieldByName(CaptionStr) Is Nothing Then Exit Do
            i += 1
        Loop

        DataField.Area = PivotArea.DataArea
        DataField.Name = "Unbound Column " & i
        DataField.Caption = "New Column " & i
        DataField.Visible = True
        DataField.Options.ShowUnboundExpressionMenu = True

        PivotGrid.Fields.Add(DataField)

        ' Object is set after the field is added, following the same order used in
        ' PopulateColumns.
        DataField.UnboundType = DevExpress.Data.UnboundColumnType.Object
        ' Selects the last cell before the editor opens. A change made in the editor raises
        ' FieldUnboundExpressionChanged, and that leads to RefreshData.
        PivotGrid.Cells.Selection = New Rectangle(PivotGrid.Cells.ColumnCount - 1, PivotGrid.Cells.RowCount - 1, 1, 1)
        PivotGrid.ShowUnboundExpressionEditor(DataField)
    End Sub

    Private Sub PivotGrid_FieldAreaChanged(ByVal sender As Object, ByVal e As DevExpress.XtraPivotGrid.PivotFieldEventArgs) Handles PivotGrid.FieldAreaChanged
        Try
            ' An area change alters which fields GetDatasetSql groups by or aggregates, so the
            ' host is asked to refresh.
            If Not m_IgnoreEvents Then RaiseEvent RefreshData()
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    Private Sub PivotGrid_FieldUnboundExpressionChanged(ByVal sender As Object, ByVal e As DevExpress.XtraPivotGrid.PivotFieldEventArgs) Handles PivotGrid.FieldUnboundExpressionChanged
        Try
            ' A new expression can pull extra hidden fields into the SELECT list, through
            ' AddFieldsFromExpression, so the data needs refreshing.
            If Not m_IgnoreEvents Then RaiseEvent RefreshData()
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the value context menu. When locked the menu is emptied. Otherwise only field value
    ''' menus get items: a sort toggle for bound row and column fields, a value limit item for every
    ''' field, and Rename and Delete only for user unbound columns.
    ''' </summary>
    Private Sub PivotGrid_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraPivotGrid.PopupMenuShowingEventArgs) Handles PivotGrid.PopupMenuShowing
        Try
            If e.Menu Is Nothing Then Exit Sub

            If m_Locked Then
                ' Emptying the menu removes the built-in items too, so no menu command can change
                ' the layout while locked.
                CType(e.Menu, DXSubMenuItem).Items.Clear()
                Exit Sub
            End If

            If e.MenuType <> PivotGridMenuType.FieldValue Then Exit Sub
            If e.HitInfo.ValueInfo.Field Is Nothing Then Exit Sub

            ' Remembered for the callbacks of the items added below, which run after this handler
            ' returns.
            PopupPivotField = e.HitInfo.ValueInfo.Field
            If PopupPivotField.UnboundType = DevExpress.Data.UnboundColumnType.Bound AndAlso _
                (PopupPivotField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea OrElse _
                 PopupPivotField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea) Then
                ' Only the opposite order is offered, so the item always reverses the current
                ' sort.
                If PopupPivotField.SortOrder = PivotSortOrder.Ascending Then
                    CType(e.Menu, DXSubMenuItem).Items.Add(New DXMenuItem("Sort descending", AddressOf SortDescendingPivotField))
                Else
                    CType(e.Menu, DXSubMenuItem).Items.Add(New DXMenuItem("Sort ascending", AddressOf SortAscendingPivotField))
                End If
            End If
            ' The caption shows the current limit, for example "Change 10 value limit...", or
            ' offers to set one when TopValueCount is 0.
            Dim MI As New DXMenuItem(If(PopupPivotField.TopValueCount = 0, "Limit value count...", _
                                                    "Change " & PopupPivotField.TopValueCount & " value limit..."), _
                                     AddressOf TopPivotField)
            ' A separator is drawn only when sort items are already above it.
            If CType(e.Menu, DXSubMenuItem).Items.Count > 0 Then MI.BeginGroup = True
            CType(e.Menu, DXSubMenuItem).Items.Add(MI)

            ' Average marks generated Avg and Count fields. Checking it together with UnboundType
            ' limits renaming and deleting to columns the user added.
            If PopupPivotField.UnboundType <> DevExpress.Data.UnboundColumnType.Bound AndAlso _
                PopupPivotField.SummaryType <> DevExpress.Data.PivotGrid.PivotSummaryType.Average Then

                CType(e.Menu, DXSubMenuItem).Items.Add(New DXMenuItem("Rename...", AddressOf RenamePivotField))
                MI = New DXMenuItem("Delete...", AddressOf DeletePivotField)
                MI.BeginGroup = True
                CType(e.Menu, DXSubMenuItem).Items.Add(MI)
            End If
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    Private Sub TopPivotField(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The box starts blank when there is no limit, otherwise it shows the current count.
            Dim InputBoxStr As String = InputBox("Change value count limit", Common.ProductName, If(PopupPivotField.TopValueCount = 0, "", CStr(PopupPivotField.TopValueCount)))
            If InputBoxStr IsNot String.Empty Then
                PopupPivotField.TopValueCount = CInt2(InputBoxStr, 0)
            End If
            PopupPivotField = Nothing
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An empty answer, which is also what InputBox returns on Cancel, keeps the caption as it is.
    ''' </summary>
    Private Sub RenamePivotField(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim InputBoxStr As String = InputBox("Rename field", Common.ProductName, PopupPivotField.Caption)
            If InputBoxStr <> "" Then
                PopupPivotField.Caption = InputBoxStr
            End If
            PopupPivotField = Nothing
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    Private Sub SortAscendingPivotField(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Sorting changes row order but not the grouped query, so RefreshData is not raised.
            PopupPivotField.SortOrder = PivotSortOrder.Ascending
            PopupPivotField = Nothing
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    Private Sub SortDescendingPivotField(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            PopupPivotField.SortOrder = PivotSortOrder.Descending
            PopupPivotField = Nothing
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same refresh rule as the other layout handlers. The prefilter becomes the WHERE clause in
    ''' GetDatasetSql.
    ''' </summary>
    Private Sub PivotGrid_PrefilterCriteriaChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not m_IgnoreEvents Then RaiseEvent RefreshData()
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Pivot element with one Field per grid field, then the criteria and chart options,
    ''' and then a Chart element holding the chart's own XML when it is showing. LoadLayout reads
    ''' back exactly these element names.
    ''' </summary>
    Public Sub WriteDefinition(ByVal Writer As XmlTextWriter) Implements IQueryGrid.WriteDefinition
        '
        'Sort columns by area, then by area index
        '
        Dim FieldList = From Column As PivotGridField In PivotGrid.Fields _
                      Order By Column.Area, Column.AreaIndex
        Writer.WriteStartElement("Pivot")
        ' Fields are ordered by area and then area index, so LoadLayout meets each area's indexes
        ' in ascending order when it closes the gaps.
        For Each PivotField As PivotGridField In FieldList
            Writer.WriteStartElement("Field")

            Writer.WriteStartElement("FieldName")
            ' Only the column part is stored; summary type and interval go in their own elements.
            Writer.WriteValue(PivotField.FieldName.Split(",")(0))
            Writer.WriteEndElement()

            Writer.WriteStartElement("SummaryType")
            ' Read from the FieldName, so a Count field is stored as Count and not as the Average
            ' it holds internally.
            Writer.WriteValue(GetSummaryType(PivotField).ToString)
            Writer.WriteEndElement()

            Writer.WriteStartElement("GroupInterval")
            Writer.WriteValue(PivotField.GroupInterval.ToString)
            Writer.WriteEndElement()

            Writer.WriteStartElement("Width")
            Writer.WriteValue(PivotField.Width)
            Writer.WriteEndElement()

            Writer.WriteStartElement("Area")
            Writer.WriteValue(PivotField.Area.ToString)
            Writer.WriteEndElement()

            Writer.WriteStartElement("AreaIndex")
            ' Hidden fields are saved with -1, so LoadLayout keeps them hidden and they take no
            ' index slot.
            Writer.WriteValue(If(PivotField.Visible, PivotField.AreaIndex, -1))
            Writer.WriteEndElement()

            Writer.WriteStartElement("SortOrder")
            Writer.WriteValue(PivotField.SortOrder.ToString)
            Writer.WriteEndElement()

            ' UnboundType and Name mark a user-added column. Generated Avg fields are left out
            ' because they are Average, so on load they are found through FindPivotGridField and
            ' PopulateColumns restores their expressions.
            If PivotField.UnboundType <> DevExpress.Data.UnboundColumnType.Bound And _
                    PivotField.SummaryType <> DevExpress.Data.PivotGrid.PivotSummaryType.Average Then
                Writer.WriteStartElement("UnboundType")
                Writer.WriteValue(PivotField.UnboundType.ToString)
                Writer.WriteEndElement()
                Writer.WriteStartElement("Name")
                Writer.WriteValue(PivotField.Name)
                Writer.WriteEndElement()
            End If

            Writer.WriteStartElement("Caption")
            Writer.WriteValue(PivotField.Caption)
            Writer.WriteEndElement()

            ' Only user expressions are saved; generated Avg expressions come back from
            ' PopulateColumns.
            If PivotField.UnboundExpression <> "" And _
                    PivotField.SummaryType <> DevExpress.Data.PivotGrid.PivotSummaryType.Average Then
                Writer.WriteStartElement("UnboundExpression")
                Writer.WriteValue(PivotField.UnboundExpression)
                Writer.WriteEndElement()
            End If

            ' The target field is stored as column, summary type and interval, the form that the
            ' three-part FindPivotGridField takes when loading.
            If PivotField.SortBySummaryInfo IsNot Nothing AndAlso _
                PivotField.SortBySummaryInfo.Field IsNot Nothing Then
                '
                'Sort by summary info is specified
                '
                Writer.WriteStartElement("SortBySummaryInfo")

                Writer.WriteStartElement("FieldName")
                Writer.WriteValue(PivotField.SortBySummaryInfo.Field.FieldName.Split(",")(0))
                Writer.WriteEndElement()

                Writer.WriteStartElement("SummaryType")
                Writer.WriteValue(GetSummaryType(PivotField.SortBySummaryInfo.Field).ToString)
                Writer.WriteEndElement()

                Writer.WriteStartElement("GroupInterval")
                Writer.WriteValue(PivotField.SortBySummaryInfo.Field.GroupInterval.ToString)
                Writer.WriteEndElement()

                Writer.WriteEndElement() '</SortBySummaryInfo>
            End If

            If PivotField.SummaryFilter IsNot Nothing Then
                Writer.WriteStartElement("SummaryFilter")
                Writer.WriteStartElement("Mode")
                Writer.WriteValue(PivotField.SummaryFilter.Mode.ToString)
                Writer.WriteEndElement()
                ' Date bounds are written in UTC using the "s" format with a trailing "Z", which
                ' LoadLayout parses with the invariant culture. Other bounds are written with the
                ' XML writer's own value formatting.
                If PivotField.SummaryFilter.StartValue IsNot Nothing Then
                    Writer.WriteStartElement("StartValue")
                    If TypeOf PivotField.SummaryFilter.StartValue Is Date Then
                        Writer.WriteValue(CDate(PivotField.SummaryFilter.StartValue).ToUniversalTime.ToString("s") & "Z")
                    Else
                        Writer.WriteValue(PivotField.SummaryFilter.StartValue)
                    End If
                    Writer.WriteEndElement()
                End If
                If PivotField.SummaryFilter.EndValue IsNot Nothing Then
                    Writer.WriteStartElement("EndValue")
                    If TypeOf PivotField.SummaryFilter.EndValue Is Date Then
                        Writer.WriteValue(CDate(PivotField.SummaryFilter.EndValue).ToUniversalTime.ToString("s") & "Z")
                    Else
                        Writer.WriteValue(PivotField.SummaryFilter.EndValue)
                    End If
                    Writer.WriteEndElement()
                End If
                Writer.WriteEndElement() '</SummaryFilter>
            End If

            Writer.WriteStartElement("TopValueCount")
            Writer.WriteValue(PivotField.TopValueCount)
            Writer.WriteEndElement()

            Writer.WriteEndElement()  '</Field>
        Next
        ' The criteria is always written, even when empty, and LoadLayout always assigns it.
        Writer.WriteStartElement("CriteriaString")
        Writer.WriteValue(PivotGrid.Prefilter.CriteriaString)
        Writer.WriteEndElement()

        ' Chart data options are saved only in chart mode, and LoadLayout reads them only when the
        ' view is Chart.
        If m_ShowAsChart Then
            Writer.WriteStartElement("OptionsChartDataSource")
            Writer.WriteStartElement("ProvideDataByColumns")
            Writer.WriteValue(PivotGrid.OptionsChartDataSource.ProvideDataByColumns)
            Writer.WriteEndElement()
            Writer.WriteEndElement() '</OptionsChartDataSource>
        End If

        Writer.WriteEndElement() '</Pivot>

        If m_ShowAsChart Then
            Writer.WriteStartElement("Chart")
            Using Str As New IO.MemoryStream
                ' The chart serializes to XML in the stream. The stream is rewound, MoveToContent
                ' skips the XML declaration, and WriteNode copies the root element into the open
                ' Chart element.
                Chart.SaveToStream(Str)
                Str.Flush()
                Str.Seek(0, System.IO.SeekOrigin.Begin)

                Using rdr As System.IO.TextReader = New IO.StreamReader(Str, System.Text.Encoding.UTF8)
                    Using XmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(rdr)
                        XmlReader.MoveToContent()
                        Writer.WriteNode(XmlReader, False)
                    End Using
                End Using
            End Using
            Writer.WriteEndElement() '</Chart>
        End If

    End Sub

    ''' <summary>
    ''' Reads the summary type from the second comma part of FieldName. "Qty,Count" gives Count,
    ''' although the field's own SummaryType is Average. A FieldName without a second part, such as
    ''' a user column's, gives the field's own SummaryType. A second part that is not a
    ''' PivotSummaryType name makes Enum.Parse throw.
    ''' </summary>
    Public Shared Function GetSummaryType(ByVal Field As PivotGridFieldBase) As PivotSummaryType
        Dim Vect() As String = Field.FieldName.Split(",")
        If UBound(Vect) > 0 AndAlso Vect(1) <> "" Then
            Return [Enum].Parse(GetType(PivotSummaryType), Vect(1))
        Else
            Return Field.SummaryType
        End If
    End Function

    ''' <summary>
    ''' The grid's field collection itself, so callers that change it change this grid.
    ''' </summary>
    Public ReadOnly Property Fields() As DevExpress.XtraPivotGrid.PivotGridFieldCollection
        Get
            Return PivotGrid.Fields
        End Get
    End Property

    Public Function GetFieldsByArea(ByVal Area As DevExpress.XtraPivotGrid.PivotArea) As System.Collections.Generic.List(Of DevExpress.XtraPivotGrid.PivotGridField)
        Return PivotGrid.GetFieldsByArea(Area)
    End Function

    ''' <summary>
    ''' The grid's prefilter itself. GetDatasetSql turns its Criteria into the WHERE clause.
    ''' </summary>
    Public ReadOnly Property Prefilter() As DevExpress.XtraPivotGrid.Prefilter
        Get
            Return PivotGrid.Prefilter
        End Get
    End Property

    Private Sub FromColumnsCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromColumnsCheck.CheckedChanged
        Try
            ' Picks whether the chart series come from the grid's columns or its rows.
            ' WriteDefinition saves this value in chart mode.
            PivotGrid.OptionsChartDataSource.ProvideDataByColumns = FromColumnsCheck.Checked
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    Private Sub ShowLabelsCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLabelsCheck.CheckedChanged
        Try
            ' Applies to every series built from the template.
            Chart.SeriesTemplate.LabelsVisibility = If(ShowLabelsCheck.Checked, DevExpress.Utils.DefaultBoolean.[True], DevExpress.Utils.DefaultBoolean.[False])
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The wizard edits the Chart field's control directly, and only in chart mode. Changes show up
    ''' in WriteDefinition's chart XML.
    ''' </summary>
    Public Sub ShowChartWizardWindow()
        If m_ShowAsChart Then
            Dim Wizard As New DevExpress.XtraCharts.Wizard.ChartWizard(Chart)
            Wizard.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Works out Custom summaries from the drill-down rows behind a cell. No rows gives Nothing and
    ''' one row gives its value. With more rows, each value is compared with the first: a value and
    ''' a null, or two values that differ, give "(Multiple values)"; otherwise the first value is
    ''' shown. Values 5, 5, 5 give 5, and 5 with null gives "(Multiple values)". This matches the
    ''' SQL CASE that PivotGridFieldToSqlField writes for Custom.
    ''' </summary>
    Private Sub PivotGrid_CustomSummary(ByVal sender As Object, ByVal e As PivotGridCustomSummaryEventArgs) Handles PivotGrid.CustomSummary
        '
        'Can do simple unique calculations. Returns the first value if all values are equal,
        'otherwise "(Multiple values)"
        '
        Try
            Dim drillDownDS As PivotDrillDownDataSource = e.CreateDrillDownDataSource()
            If drillDownDS.RowCount = 0 Then
                e.CustomValue = Nothing
            ElseIf drillDownDS.RowCount = 1 Then
                e.CustomValue = drillDownDS(0)(e.DataField)
            Else
                For I As Integer = 1 To drillDownDS.RowCount - 1
                    If ((drillDownDS(I)(e.DataField) IsNot Nothing) Or (drillDownDS(0)(e.DataField) IsNot Nothing)) AndAlso _
                        Not ((drillDownDS(I)(e.DataField) IsNot Nothing) AndAlso _
                             (drillDownDS(0)(e.DataField) IsNot Nothing)) OrElse _
                        (drillDownDS(I)(e.DataField) IsNot Nothing) AndAlso _
                        (drillDownDS(0)(e.DataField) IsNot Nothing) AndAlso _
                        Not (drillDownDS(I)(e.DataField).Equals(drillDownDS(0)(e.DataField))) Then
                        e.CustomValue = "(Multiple values)"
                        Exit Sub
                    End If
                Next
                e.CustomValue = drillDownDS(0)(e.DataField)
            End If
        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the SQL expression for one field. Row and column fields come back unaggregated, with
    ''' date intervals applied. Fields in any other area are wrapped in the aggregate named by
    ''' GetSummaryType. ToOriginalType turns an interval number back into a datetime for SELECT
    ''' lists, and InGroupBy skips the casts so GROUP BY uses the raw column.
    ''' </summary>
    Friend Shared Function PivotGridFieldToSqlField(ByVal Field As PivotGridField, _
                                                    ByVal Schema As DataTable, _
                                                    ByVal ToOriginalType As Boolean, _
                                                    ByVal InGroupBy As Boolean) As String
        Dim FieldName As String = Field.FieldName.Split(",")(0)
        ' The row count field has no column of its own, so every area gets COUNT(*).
        If FieldName = "__RowCount" Then
            '
            'There is no such column
            '
            Return "COUNT(*)"
        End If

        Dim FieldType As Type = Nothing
        ' A name that is not in the schema leaves FieldType as Nothing. Then only the interval and
        ' summary branches below can apply.
        If Schema.Columns.Contains(FieldName) Then
            FieldType = Schema.Columns(FieldName).DataType
        Else
            FieldType = Nothing
        End If
        Dim SqlFieldName As String = "[" & FieldName & "]"

        If FieldType Is GetType(Boolean) Then
            ' Booleans are cast to INTEGER and strings to VARCHAR(MAX) in SELECT expressions.
            ' GROUP BY uses the bare column.
            If Not InGroupBy Then SqlFieldName = "CAST(" & SqlFieldName & " AS INTEGER)"
        ElseIf FieldType Is GetType(String) Then
            If Not InGroupBy Then SqlFieldName = "CAST(" & SqlFieldName & " AS VARCHAR(MAX))"
        Else
            '
            'Apply function on date fields to group accordingly
            '
            Select Case Field.GroupInterval
                ' Date grouping uses the day count from SQL's zero date, and with ToOriginalType
                ' it adds that count back to date 0, which gives midnight of the same day.
                Case PivotGroupInterval.Date
                    SqlFieldName = "DATEDIFF(DAY, 0, " & SqlFieldName & ")"
                    If ToOriginalType Then SqlFieldName = "DateAdd(DAY, " & SqlFieldName & ", 0)"
                Case PivotGroupInterval.DateMonth
                    ' MONTH gives 1 to 12. With ToOriginalType, month 5 becomes DateAdd(MONTH, 4,
                    ' 0), the fifth month of the zero date's year, so only the month is kept.
                    SqlFieldName = "MONTH(" & SqlFieldName & ")"
                    If ToOriginalType Then SqlFieldName = "DateAdd(MONTH, " & SqlFieldName & " - 1, 0)"
                Case PivotGroupInterval.DateQuarter
                    SqlFieldName = "DATEPART(" & Chr(34) & "q" & Chr(34) & "," & SqlFieldName & ")"
                    ' Quarter 3 becomes DateAdd(MONTH, 6, 0), the first month of that quarter in
                    ' the zero date's year.
                    If ToOriginalType Then SqlFieldName = "DateAdd(MONTH, " & SqlFieldName & " * 3 - 3, 0)"
                Case PivotGroupInterval.DateYear
                    SqlFieldName = "YEAR(" & SqlFieldName & ")"
                    ' Subtracting 1900 and adding that many years to date 0 gives the start of the
                    ' grouped year.
                    If ToOriginalType Then SqlFieldName = "DateAdd(YEAR, " & SqlFieldName & " - 1900, 0)"
            End Select
        End If

        ' Fields outside the row and column areas, as tested by Common.IsIn, are aggregated. Row
        ' and column fields fall through to the GROUP BY expression.
        If Not Common.IsIn(Field.Area, PivotArea.ColumnArea, PivotArea.RowArea) Then
            Select Case GetSummaryType(Field)
                Case PivotSummaryType.Count
                    Return "COUNT(" & SqlFieldName & ")"
                Case PivotSummaryType.Average
                    ' SQL AVG over integers returns an integer, so the cast keeps fractions: 1 and
                    ' 2 average to 1.5 rather than 1.
                    If FieldType Is GetType(Int32) Then
                        Return "AVG(CAST(" & SqlFieldName & " AS DECIMAL(19,7)))"
                    Else
                        Return "AVG(" & SqlFieldName & ")"
                    End If
                Case PivotSummaryType.Custom
                    ' When MIN equals MAX the group has a single value, which is shown as text.
                    ' Otherwise the same "(Multiple values)" text as PivotGrid_CustomSummary is
                    ' used.
                    Return "CASE WHEN MIN(" & SqlFieldName & ") = MAX(" & SqlFieldName & ") THEN MIN(CAST(" & SqlFieldName & " AS VARCHAR(255))) ELSE '(Multiple values)' END"
                Case PivotSummaryType.Min
                    Return "MIN(" & SqlFieldName & ")"
                Case PivotSummaryType.Max
                    Return "MAX(" & SqlFieldName & ")"
                Case PivotSummaryType.Sum
                    Return "SUM(" & SqlFieldName & ")"
                Case PivotSummaryType.StdDev
                    Return "STDEV(" & SqlFieldName & ")"
                Case PivotSummaryType.StdDevp
                    Return "STDEVP(" & SqlFieldName & ")"
            End Select
        End If
        ' Row and column fields, and summary types with no case above, return the expression
        ' without aggregation.
        Return SqlFieldName
    End Function

    '
    'Add fields used for unbound expressions in the criteria (predicates only, not quotes)
    '
    Private Sub AddFieldsFromExpression(ByVal Criteria As DevExpress.Data.Filtering.CriteriaOperator, _
                                        ByVal Fields As List(Of PivotGridField))
        ' Walks the parsed criteria tree and collects every field whose FieldName is used as a
        ' property. It also follows each found field's own unbound expression. For "[Qty,Sum] /
        ' [Qty,Count]" it adds both fields. The Contains check stops duplicates and ends the
        ' recursion when expressions refer to each other.
        If TypeOf Criteria Is DevExpress.Data.Filtering.BinaryOperator Then
            Dim Us As DevExpress.Data.Filtering.BinaryOperator = Criteria
            AddFieldsFromExpression(Us.LeftOperand, Fields)
            AddFieldsFromExpression(Us.RightOperand, Fields)
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.FunctionOperator Then
            Dim Us As DevExpress.Data.Filtering.FunctionOperator = Criteria
            For Each Op As DevExpress.Data.Filtering.CriteriaOperator In Us.Operands
                AddFieldsFromExpression(Op, Fields)
            Next
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.GroupOperator Then
            Dim Us As DevExpress.Data.Filtering.GroupOperator = Criteria
            For Each Op As DevExpress.Data.Filtering.CriteriaOperator In Us.Operands
                AddFieldsFromExpression(Op, Fields)
            Next
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.UnaryOperator Then
            Dim Us As DevExpress.Data.Filtering.UnaryOperator = Criteria
            AddFieldsFromExpression(Us.Operand, Fields)
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.OperandProperty Then
            Dim Us As DevExpress.Data.Filtering.OperandProperty = Criteria
            Dim Field As PivotGridField = Me.FindPivotGridFieldByFieldName(Us.PropertyName)
            If Field IsNot Nothing Then
                ' A field is added before its expression is walked, so a field that refers back to
                ' itself is seen as already present and the recursion stops.
                If Not Fields.Contains(Field) Then
                    Fields.Add(Field)
                    If Field.UnboundExpression <> "" Then AddFieldsFromExpression(Field.UnboundExpression, Fields)
                End If
            End If
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.ConstantValue Then
            '
            'Not considered
            '
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.OperandValue Then
            '
            'Not considered
            '
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.BetweenOperator Then
            Dim Us As DevExpress.Data.Filtering.BetweenOperator = Criteria
            AddFieldsFromExpression(Us.TestExpression, Fields)
            AddFieldsFromExpression(Us.BeginExpression, Fields)
            AddFieldsFromExpression(Us.EndExpression, Fields)
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.InOperator Then
            Dim Us As DevExpress.Data.Filtering.InOperator = Criteria
            AddFieldsFromExpression(Us.LeftOperand, Fields)
            For Each Op As DevExpress.Data.Filtering.CriteriaOperator In Us.Operands
                AddFieldsFromExpression(Op, Fields)
            Next
        End If
    End Sub

    Private Sub AddFieldsFromExpression(ByVal UnboundExpression As String, _
                                        ByVal Fields As List(Of PivotGridField))
        ' The string overload parses the expression and hands the resulting tree to the overload
        ' above.
        Dim Criteria As DevExpress.Data.Filtering.CriteriaOperator = _
            DevExpress.Data.Filtering.CriteriaOperator.Parse(UnboundExpression)
        AddFieldsFromExpression(Criteria, Fields)
    End Sub

    Private Function ToWhereClause(ByVal Criteria As DevExpress.Data.Filtering.CriteriaOperator, _
                                   ByVal Schema As DataTable) As String
        ' The grid's fields are passed along with the schema, so the conversion can map criteria
        ' property names onto fields.
        Return OurGridView.ToWhereClause(Criteria, PivotGrid.Fields, Schema)
    End Function

    ''' <summary>
    ''' For each field with a TopValueCount it appends a LEFT JOIN to a DENSE_RANK subquery over
    ''' MainSqlStatement, plus a limit on that rank to RankWhere. For a first field "Region,Custom"
    ''' with limit 5, it adds a subquery aliased [Tbl,Region,Custom] that returns
    ''' [Rank,Region,Custom], joined on [Region,Custom], and the condition "[Rank,Region,Custom]
    ''' &lt;= 5".
    ''' </summary>
    Private Sub GenerateRank(ByVal Fields As List(Of PivotGridField), _
                             ByVal Schema As DataTable, _
                             ByVal MainSqlStatement As String, _
                             ByRef RankJoins As String, _
                             ByRef RankWhere As String, ByRef RankOrder As String)
        For I As Integer = 0 To Fields.Count - 1
            Dim PivotField As PivotGridField = Fields(I)

            If PivotField.TopValueCount <> 0 Then

                RankJoins = RankJoins & " LEFT JOIN (SELECT "
                '
                'Add parent columns in SELECT list
                '
                For J As Integer = 0 To I
                    If J <> 0 Then RankJoins = RankJoins & ", "
                    RankJoins = RankJoins & "[" & Fields(J).FieldName & "]"
                Next
                '
                'Add rank column
                '
                RankJoins = RankJoins & ", DENSE_RANK() OVER ("
                ' From the second field on, the rank is partitioned by the fields up to and
                ' including this one.
                If I > 0 Then
                    '
                    'Add groups which will prevent hiding the lower values
                    '
                    RankJoins = RankJoins & "PARTITION BY "
                    For J As Integer = 0 To I
                        If J <> 0 Then RankJoins = RankJoins & ", "
                        RankJoins = RankJoins & "[" & Fields(J).FieldName & "]"
                    Next
                End If
                '
                'Add ORDER BY clause
                '
                RankJoins = RankJoins & "ORDER BY "
                Dim SortInfoPivotField As PivotGridField
                ' When the field sorts by a summary, that summary field is ranked first, in the
                ' same direction as the field's sort order.
                If Not Fields(I).SortBySummaryInfo.Field Is Nothing Then
                    SortInfoPivotField = Fields(I).SortBySummaryInfo.Field
                    RankJoins = RankJoins & "[" & SortInfoPivotField.FieldName & "]" & _
                        If(PivotField.SortOrder = PivotSortOrder.Ascending, "", " DESC") & ", "
                End If
                RankJoins = RankJoins & "[" & PivotField.FieldName & "]" & _
                    If(PivotField.SortOrder = PivotSortOrder.Ascending, "", " DESC") & _
                    ") AS [Rank," & PivotField.FieldName & "]"

                RankJoins = RankJoins & " FROM (" & MainSqlStatement & ") Tbl2 GROUP BY "
                For J As Integer = 0 To I
                    If J <> 0 Then RankJoins = RankJoins & ", "
                    RankJoins = RankJoins & "[" & Fields(J).FieldName & "]"
                Next
                RankJoins = RankJoins & ") [Tbl," & PivotField.FieldName & "] ON "

                For J As Integer = 0 To I
                    If J <> 0 Then RankJoins = RankJoins & " AND "
                    RankJoins = RankJoins & _
                        "[Tbl," & PivotField.FieldName & "].[" & Fields(J).FieldName & "] = Tbl.[" & Fields(J).FieldName & "]"
                Next

                ' Limits from several fields are joined with AND, so a row must meet every limit.
                RankWhere = RankWhere & _
                    If(RankWhere <> "", " AND ", "") & "[Rank," & PivotField.FieldName & "] <= " & Fields(I).TopValueCount
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the SELECT for the current layout. Bound row and column fields are grouped, bound
    ''' data fields are aggregated, and hidden fields used by visible unbound expressions are added.
    ''' The prefilter becomes the WHERE clause. RowCount 0 returns no rows, a negative value means
    ''' no TOP, and a positive value fetches one row more than RowCount.
    ''' </summary>
    Public Function GetDatasetSql(ByVal FromClause As String, _
                                  ByVal RowCount As Integer, _
                                  ByVal Schema As DataTable) As String Implements IQueryGrid.GetDatasetSql
        If FromClause <> "" Then
            Dim Sql As String = ""
            Dim Select1Fields As String = ""
            Dim Select1Where As String = ""
            Dim Select1GroupBy As String = ""
            Dim RankJoins As String = ""
            Dim RankWhere As String = ""
            Dim RankOrder As String = ""

            Dim DSQFields As New List(Of PivotGridField)
            Dim TopStatement As String = ""

            ' RowCount 0 skips every field, so the query is only "TOP 0" with the row count column
            ' and all columns.
            If RowCount <> 0 Then
                Dim Filter As List(Of PivotGridField) = GetFieldsByArea(PivotArea.RowArea)
                Filter.AddRange(GetFieldsByArea(PivotArea.ColumnArea))
                '
                'Add columns to SELECT and GROUP BY list
                '
                For Each Column As PivotGridField In Filter
                    If Column.UnboundType = DevExpress.Data.UnboundColumnType.Bound Then
                        DSQFields.Add(Column)
                        ' GROUP BY gets the raw expression and SELECT gets the converted one,
                        ' aliased to the FieldName. A month field gives GROUP BY MONTH([Shipped])
                        ' and SELECT DateAdd(MONTH, MONTH([Shipped]) - 1, 0) AS
                        ' [Shipped,Custom,DateMonth].
                        Select1GroupBy = Select1GroupBy & PivotGridFieldToSqlField(Column, Schema, False, True) & ", "
                        Select1Fields = Select1Fields & PivotGridFieldToSqlField(Column, Schema, True, False) & " AS [" & Column.FieldName & "], "
                    End If
                Next
                For Each Column As PivotGridField In GetFieldsByArea(PivotArea.DataArea)
                    If Column.UnboundType = DevExpress.Data.UnboundColumnType.Bound Then
                        DSQFields.Add(Column)
                        ' With nothing to group by, data fields are returned as raw columns under
                        ' their FieldName aliases. The row count becomes a literal 1 per row.
                        If Select1GroupBy = "" Then
                            If Column.FieldName.Split(",")(0) <> "__RowCount" Then
                                Select1Fields = Select1Fields & "[" & Column.FieldName.Split(",")(0) & "] AS [" & Column.FieldName & "], "
                            Else
                                Select1Fields = Select1Fields & "1 AS [" & Column.FieldName & "], "
                            End If
                        Else
                            Select1Fields = Select1Fields & PivotGridFieldToSqlField(Column, Schema, True, False) & " AS [" & Column.FieldName & "], "
                        End If
                    End If
                Next
                ' Hidden fields referenced by visible user expressions must be in the result, or
                ' the grid cannot evaluate those expressions. A user expression "[Qty,Sum] * 2"
                ' brings the hidden "Qty,Sum" field into the SELECT.
                Dim TempDS As New List(Of PivotGridField)
                For Each Column As PivotGridField In GetFieldsByArea(PivotArea.DataArea)
                    If Column.UnboundType <> DevExpress.Data.UnboundColumnType.Bound And Column.Visible Then
                        AddFieldsFromExpression(Column.UnboundExpression, TempDS)
                    End If
                Next
                For Each Column As PivotGridField In TempDS
                    ' Only hidden fields without a date interval are added; visible ones already
                    ' went in through their own area.
                    If Not Column.Visible AndAlso Column.GroupInterval = PivotGroupInterval.[Default] Then
                        DSQFields.Add(Column)
                        If Select1GroupBy = "" Then
                            If Column.FieldName.Split(",")(0) <> "__RowCount" Then
                                Select1Fields = Select1Fields & "[" & Column.FieldName.Split(",")(0) & "] AS [" & Column.FieldName & "], "
                            Else
                                Select1Fields = Select1Fields & "1 AS [" & Column.FieldName & "], "
                            End If
                        Else
                            Select1Fields = Select1Fields & PivotGridFieldToSqlField(Column, Schema, True, False) & " AS [" & Column.FieldName & "], "
                        End If
                    End If
                Next
                If Select1GroupBy <> "" Then
                    ' Removes the trailing ", ". With no grouped field, RowCount is forced to 0,
                    ' and the query below then returns no rows.
                    Select1GroupBy = Strings.Left(Select1GroupBy, Len(Select1GroupBy) - 2)
                Else
                    RowCount = 0
                End If
                ' The prefilter becomes a WHERE clause ahead of GROUP BY, so it filters rows
                ' before they are aggregated.
                Select1Where = ToWhereClause(Prefilter.Criteria, Schema)
                If Select1Where <> "" Then
                    Select1Where = vbCrLf & "WHERE " & Select1Where
                End If
                If Select1GroupBy <> "" Then
                    Select1GroupBy = vbCrLf & "GROUP BY " & Select1GroupBy
                End If
            End If

            If Select1Fields <> "" Then
                ' Removes the trailing ", " from the field list.
                Select1Fields = Strings.Left(Select1Fields, Len(Select1Fields) - 2)
            Else
                ' Without any selected field, RowCount 0 still gets the row count column that
                ' PopulateColumns turns into a Count field; otherwise every column is selected.
                If RowCount = 0 Then
                    Select1Fields = "1 AS [__RowCount,Sum], *" 'same as __RowNumber,Sum in PivotGrid column names
                Else
                    Select1Fields = "*"
                End If
            End If

            ' RowCount 100 gives "TOP 101 ", 0 gives "TOP 0 ", and -1 gives no TOP.
            TopStatement = If(RowCount >= 0, "TOP " & If(RowCount = 0, 0, RowCount + 1) & " ", "")

            Sql = "SELECT " & TopStatement & Select1Fields & vbCrLf & _
                  "FROM " & FromClause & Select1Where & Select1GroupBy

            ' When rank limits exist, the grouped query is wrapped as Tbl. The rank joins are
            ' attached, and only the collected FieldName columns are selected, or * if there are
            ' none.
            If RankWhere <> "" Then
                Dim SelectFields As String = ""
                For Each PivotField As PivotGridField In DSQFields
                    SelectFields = SelectFields & "[" & PivotField.FieldName & "], "
                Next
                If SelectFields <> "" Then
                    SelectFields = Strings.Left(SelectFields, Len(SelectFields) - 2)
                Else
                    SelectFields = "*"
                End If
                Sql = "SELECT " & SelectFields & " FROM (" & Sql & ") Tbl" & RankJoins & " WHERE " & RankWhere & If(RankOrder <> "", " ORDER BY ", "") & RankOrder
            End If

            Return Sql
        Else
            ' An empty FROM clause gives an empty string instead of SQL.
            Return ""
        End If

    End Function
End Class
End Namespace
