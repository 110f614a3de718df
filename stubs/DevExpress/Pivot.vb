' Stand-in for DevExpress.XtraPivotGrid, written from the program's calls: the pivot grid groups the
' data source's rows by its row and column fields and sums (counts, averages...) the data fields,
' showing the result in a DataGridView.
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.PivotGrid
Imports DevExpress.Utils

Namespace DevExpress.XtraPivotGrid
    Public Enum PivotArea
        RowArea
        ColumnArea
        FilterArea
        DataArea
    End Enum

    Public Enum PivotGroupInterval
        [Default]
        [Date]
        DateDay
        DateDayOfWeek
        DateDayOfYear
        DateWeekOfMonth
        DateWeekOfYear
        DateMonth
        DateQuarter
        DateYear
        YearAge
        MonthAge
        WeekAge
        DayAge
        Alphabetical
        Numeric
        Custom
    End Enum

    Public Enum PivotSortOrder
        Ascending
        Descending
    End Enum

    Public Enum AllowHideFieldsType
        Never
        Always
        WhenCustomizationFormVisible
    End Enum

    Public Enum PivotGridMenuType
        Header
        HeaderArea
        FieldValue
        Cell
        HeaderSummaries
    End Enum

    Public Enum PivotGridScrolling
        CellsArea
        Control
    End Enum

    Public Enum PivotChartFieldValuesProvideMode
        [Default]
        Value
        DisplayText
    End Enum

    Public Enum PivotSummaryFilterMode
        LastLevel
        SpecificLevel
    End Enum

    Public Enum PivotGridValueType
        Value
        Total
        GrandTotal
        CustomTotal
    End Enum

    Public Class PivotGridFieldOptions
        Public Property ShowUnboundExpressionMenu As Boolean
        Public Property AllowEdit As Boolean = True
        Public Property AllowDrag As DefaultBoolean
        Public Property AllowSort As DefaultBoolean
        Public Property AllowFilter As DefaultBoolean
        Public Property ShowInCustomizationForm As Boolean = True
    End Class

    Public Class PivotSummaryFilter
        Public Property StartValue As Object
        Public Property EndValue As Object
        Public Property Mode As PivotSummaryFilterMode
        Public Property RowField As PivotGridField
        Public Property ColumnField As PivotGridField
    End Class

    Public Class PivotGridFieldSortBySummaryInfo
        Public Property Field As PivotGridField
        Public Property FieldName As String = ""
        Public Property SummaryType As PivotSummaryType
    End Class

    Public Class PivotGridFieldBase
        Inherits Component
        Public Property Name As String = ""
        Public Property FieldName As String = ""
        Public Property Caption As String = ""
        Public Property Area As PivotArea
        Private m_AreaIndex As Integer = -1, m_Visible As Boolean = True
        ' A place in an area shows the field; -1 (or Visible False) hides it.
        Public Property AreaIndex As Integer
            Get
                Return If(m_Visible, m_AreaIndex, -1)
            End Get
            Set(value As Integer)
                m_AreaIndex = Math.Max(value, -1)
                m_Visible = value >= 0
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value
                If Not value Then m_AreaIndex = -1
            End Set
        End Property
        Public Property Width As Integer = 100
        Public Property SummaryType As PivotSummaryType = PivotSummaryType.Sum
        Public Property GroupInterval As PivotGroupInterval
        ''' <summary>
        ''' SortOrder and TopValueCount are stored but never read in this stub, so groups always
        ''' come out in ascending order and are never cut down. DevExpress, by contrast, sorts a
        ''' field's values descending and keeps only its top values when these are set.
        ''' </summary>
        Public Property SortOrder As PivotSortOrder
        Public Property TopValueCount As Integer
        Public Property UnboundType As UnboundColumnType
        Public Property UnboundExpression As String = ""
        Public Property UnboundFieldName As String = ""
        Public Property Tag As Object
        Public ReadOnly Property CellFormat As New FormatInfo()
        Public ReadOnly Property ValueFormat As New FormatInfo()
        Public ReadOnly Property TotalValueFormat As New FormatInfo()
        Public ReadOnly Property Options As New PivotGridFieldOptions()
        ''' <summary>
        ''' Nothing in this stub reads these two settings, so sorting by a summary and filtering on
        ''' summary values have no effect here, unlike DevExpress, which applies both.
        ''' </summary>
        Public ReadOnly Property SummaryFilter As New PivotSummaryFilter()
        Public ReadOnly Property SortBySummaryInfo As New PivotGridFieldSortBySummaryInfo()
        Public ReadOnly Property Appearance As New ViewAppearancesPivot()
        Public Overrides Function ToString() As String
            Return If(Caption = "", FieldName, Caption)
        End Function
    End Class

    Public Class ViewAppearancesPivot
        Public ReadOnly Property Cell As New AppearanceObject()
        Public ReadOnly Property Header As New AppearanceObject()
        Public ReadOnly Property Value As New AppearanceObject()
    End Class

    Public Class PivotGridField
        Inherits PivotGridFieldBase
        Public Sub New()
        End Sub
        Public Sub New(fieldName As String, area As PivotArea)
            Me.FieldName = fieldName : Me.Area = area
        End Sub
        Friend Owner As PivotGridControl
        Public ReadOnly Property PivotGrid As PivotGridControl
            Get
                Return Owner
            End Get
        End Property
    End Class

    Public Class PivotGridFieldCollection
        Inherits CollectionBase
        Implements IEnumerable(Of PivotGridField)
        Private ReadOnly m_Owner As PivotGridControl
        Public Sub New(owner As PivotGridControl)
            m_Owner = owner
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As PivotGridField
            Get
                Return DirectCast(List(index), PivotGridField)
            End Get
        End Property
        Default Public ReadOnly Property Item(fieldName As String) As PivotGridField
            Get
                For Each f As PivotGridField In List
                    If f.FieldName = fieldName Then Return f
                Next
                Return Nothing
            End Get
        End Property
        Public Function Add(field As PivotGridField) As Integer
            field.Owner = m_Owner
            Return List.Add(field)
        End Function
        Public Function Add(fieldName As String, area As PivotArea) As PivotGridField
            Dim f As New PivotGridField(fieldName, area)
            Add(f)
            Return f
        End Function
        Public Function Add() As PivotGridField
            Dim f As New PivotGridField()
            Add(f)
            Return f
        End Function
        Public Sub AddRange(fields() As PivotGridField)
            For Each f In fields
                Add(f)
            Next
        End Sub
        Public Sub Remove(field As PivotGridField)
            List.Remove(field)
        End Sub
        Public Function GetFieldByName(name As String) As PivotGridField
            For Each f As PivotGridField In List
                If f.Name = name Then Return f
            Next
            Return Nothing
        End Function
        Public Function Contains(field As PivotGridField) As Boolean
            Return List.Contains(field)
        End Function
        Private Function GetTypedEnumerator() As IEnumerator(Of PivotGridField) Implements IEnumerable(Of PivotGridField).GetEnumerator
            Return InnerList.Cast(Of PivotGridField)().GetEnumerator()
        End Function
    End Class

    Public Class PivotGridOptionsView
        ''' <summary>
        ''' Only ShowRowGrandTotals and ShowColumnGrandTotals change what RefreshData builds in this
        ''' stub. The other switches are stored and ignored, and no subtotals are ever produced for
        ''' outer row or column fields. DevExpress shows or hides totals and header areas according
        ''' to them.
        ''' </summary>
        Public Property ShowRowTotals As Boolean = True
        Public Property ShowRowHeaders As Boolean = True
        Public Property ShowRowGrandTotals As Boolean = True
        Public Property ShowColumnTotals As Boolean = True
        Public Property ShowColumnGrandTotals As Boolean = True
        Public Property ShowFilterHeaders As Boolean = True
        Public Property ShowDataHeaders As Boolean = True
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowColumnGrandTotalHeader As Boolean = True
    End Class

    Public Class PivotGridOptionsCustomization
        Public Property AllowDrag As Boolean = True
        Public Property AllowDragInCustomizationForm As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowFilterInCustomizationForm As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property AllowSortInCustomizationForm As Boolean = True
        Public Property AllowSortBySummary As Boolean = True
        Public Property AllowPrefilter As Boolean = True
        Public Property AllowCustomizationForm As Boolean = True
        Public Property AllowHideFields As AllowHideFieldsType
        Public Property CustomizationFormStyle As DevExpress.XtraPivotGrid.Customization.CustomizationFormStyle
    End Class

    Public Class PivotGridOptionsBehavior
        Public Property HorizontalScrolling As PivotGridScrolling
        Public Property CopyToClipboardWithFieldValues As Boolean
        Public Property ApplyBestFitOnFieldDragging As Boolean
    End Class

    Public Class PivotGridOptionsChartDataSource
        Public Property ProvideDataByColumns As Boolean
        Public Property SelectionOnly As Boolean
        Public Property FieldValuesProvideMode As PivotChartFieldValuesProvideMode
    End Class

    Public Class PivotGridOptionsLayout
        Public Property AddNewGroups As Boolean
    End Class

    Public Class Prefilter
        Private ReadOnly m_Owner As PivotGridControl
        Private m_Criteria As CriteriaOperator
        Public Property Enabled As Boolean = True
        Friend Sub New(owner As PivotGridControl)
            m_Owner = owner
        End Sub
        Public Property Criteria As CriteriaOperator
            Get
                Return m_Criteria
            End Get
            Set(value As CriteriaOperator)
                m_Criteria = value
                m_Owner.RefreshData()
            End Set
        End Property
        Public Property CriteriaString As String
            Get
                Return If(m_Criteria Is Nothing, "", m_Criteria.ToString())
            End Get
            Set(value As String)
                Criteria = CriteriaOperator.Parse(value)
            End Set
        End Property
        Public Sub ChangePrefilterVisible()
            ' This stub asks for the criteria string in an input box and applies whatever text
            ' comes back, even when the box is cancelled. DevExpress instead shows or hides its
            ' prefilter editor window.
            Dim text = InputBox("Filter:", "Prefilter", CriteriaString)
            CriteriaString = text
        End Sub
        Public Sub Clear()
            Criteria = Nothing
        End Sub
    End Class

    Public Class PivotGridCells
        Private ReadOnly m_Owner As PivotGridControl
        Friend Sub New(owner As PivotGridControl)
            m_Owner = owner
        End Sub
        Public ReadOnly Property RowCount As Integer
            Get
                Return m_Owner.Table.RowCount
            End Get
        End Property
        Public ReadOnly Property ColumnCount As Integer
            Get
                Return Math.Max(0, m_Owner.Table.ColumnCount - m_Owner.RowFieldCount)
            End Get
        End Property
        Public Property Selection As Rectangle
            Get
                Dim cells = m_Owner.Table.SelectedCells.Cast(Of DataGridViewCell)().ToList()
                If cells.Count = 0 Then Return Rectangle.Empty
                Dim x0 = cells.Min(Function(c) c.ColumnIndex) - m_Owner.RowFieldCount, y0 = cells.Min(Function(c) c.RowIndex)
                Return New Rectangle(x0, y0, cells.Max(Function(c) c.ColumnIndex) - m_Owner.RowFieldCount - x0 + 1, cells.Max(Function(c) c.RowIndex) - y0 + 1)
            End Get
            Set(value As Rectangle)
                m_Owner.Table.ClearSelection()
                For y = value.Top To value.Bottom - 1
                    For x = value.Left To value.Right - 1
                        If y < RowCount AndAlso x < ColumnCount Then m_Owner.Table(x + m_Owner.RowFieldCount, y).Selected = True
                    Next
                Next
            End Set
        End Property
    End Class

    ''' <summary>The pivot table: rows and columns grouped by field values, data fields summarised.</summary>
    Public Class PivotGridControl
        Inherits UserControl
        Implements ISupportInitialize
        Friend ReadOnly Table As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
        Private m_DataSource As Object
        Private m_Update As Integer
        Private m_Result As DataTable
        Private m_Drill As New Dictionary(Of Tuple(Of Integer, Integer), List(Of Object))
        Private m_FieldList As ListBox
        Public ReadOnly Property Fields As PivotGridFieldCollection
        Public ReadOnly Property Prefilter As Prefilter
        Public ReadOnly Property Cells As PivotGridCells
        Public ReadOnly Property OptionsView As New PivotGridOptionsView()
        Public ReadOnly Property OptionsCustomization As New PivotGridOptionsCustomization()
        Public ReadOnly Property OptionsBehavior As New PivotGridOptionsBehavior()
        Public ReadOnly Property OptionsChartDataSource As New PivotGridOptionsChartDataSource()
        Public ReadOnly Property OptionsLayout As New PivotGridOptionsLayout()
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
        Public Property DataMember As String = ""

        Public Event FieldAreaChanged As PivotFieldEventHandler
        Public Event FieldUnboundExpressionChanged As PivotFieldEventHandler
        Public Event PopupMenuShowing As PopupMenuShowingEventHandler
        Public Event CustomSummary As PivotGridCustomSummaryEventHandler
        Public Event CellDoubleClick As EventHandler
        Public Event ShowingCustomizationForm As EventHandler

        Public Sub New()
            Fields = New PivotGridFieldCollection(Me)
            Prefilter = New Prefilter(Me)
            Cells = New PivotGridCells(Me)
            Controls.Add(Table)
            AddHandler Table.CellMouseClick, AddressOf OnCellMouseClick
        End Sub

        Public Property DataSource As Object
            Get
                Return m_DataSource
            End Get
            Set(value As Object)
                m_DataSource = value
                RefreshData()
            End Set
        End Property

        Public Sub BeginUpdate()
            m_Update += 1
        End Sub

        Public Sub EndUpdate()
            m_Update -= 1
            If m_Update = 0 Then RefreshData()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        Public Function GetFieldsByArea(area As PivotArea) As List(Of PivotGridField)
            Return Fields.Cast(Of PivotGridField)().Where(Function(f) f.Visible AndAlso f.Area = area).OrderBy(Function(f) f.AreaIndex).ToList()
        End Function

        Friend ReadOnly Property RowFieldCount As Integer
            Get
                Return Math.Max(1, GetFieldsByArea(PivotArea.RowArea).Count)
            End Get
        End Property

        Private Function Rows() As IList
            If m_DataSource Is Nothing Then Return New ArrayList()
            Return TryCast(ListBindingHelper.GetList(m_DataSource, DataMember), IList)
        End Function

        ''' <summary>A field's value for a row, with its date grouping or unbound expression applied.</summary>
        Friend Function FieldValue(row As Object, f As PivotGridFieldBase, props As PropertyDescriptorCollection) As Object
            Dim v As Object
            If f.UnboundType <> UnboundColumnType.Bound AndAlso f.UnboundExpression <> "" Then
                v = CriteriaOperator.Evaluate(CriteriaOperator.Parse(f.UnboundExpression), Function(n) RawValue(row, n, props))
            Else
                v = RawValue(row, f.FieldName, props)
            End If
            If TypeOf v Is DateTime Then
                Dim d = CDate(v)
                ' Only these date intervals group the value in this stub. DateDayOfYear,
                ' DateWeekOfYear, DateWeekOfMonth, the age intervals, Alphabetical and Numeric all
                ' leave the value ungrouped, unlike DevExpress, which groups by each of them.
                Select Case f.GroupInterval
                    Case PivotGroupInterval.Date : Return d.Date
                    Case PivotGroupInterval.DateYear : Return d.Year
                    Case PivotGroupInterval.DateMonth : Return d.Month
                    Case PivotGroupInterval.DateQuarter : Return (d.Month - 1) \ 3 + 1
                    Case PivotGroupInterval.DateDay : Return d.Day
                    Case PivotGroupInterval.DateDayOfWeek : Return d.DayOfWeek
                End Select
            End If
            Return v
        End Function

        Private Function RawValue(row As Object, name As String, props As PropertyDescriptorCollection) As Object
            Dim f = Fields.GetFieldByName(name)
            If f IsNot Nothing AndAlso f.UnboundExpression <> "" AndAlso f.UnboundType <> UnboundColumnType.Bound Then Return FieldValue(row, f, props)
            Dim p = props.Find(name, True)
            If p Is Nothing AndAlso f IsNot Nothing Then p = props.Find(f.FieldName, True)
            If p Is Nothing Then Return Nothing
            Dim v = p.GetValue(row)
            Return If(Convert.IsDBNull(v), Nothing, v)
        End Function

        Private Function Summarise(f As PivotGridField, items As List(Of Object), props As PropertyDescriptorCollection) As Object
            Dim values = items.Select(Function(r) FieldValue(r, f, props)).Where(Function(v) v IsNot Nothing).ToList()
            Select Case f.SummaryType
                Case PivotSummaryType.Count : Return values.Count
                Case PivotSummaryType.Sum : Return values.Sum(Function(v) Convert.ToDecimal(v))
                Case PivotSummaryType.Average : Return If(values.Count = 0, Nothing, CObj(values.Average(Function(v) Convert.ToDecimal(v))))
                Case PivotSummaryType.Min : Return If(values.Count = 0, Nothing, values.Min())
                Case PivotSummaryType.Max : Return If(values.Count = 0, Nothing, values.Max())
                Case PivotSummaryType.StdDev, PivotSummaryType.StdDevp, PivotSummaryType.Var, PivotSummaryType.Varp
                    Dim n = values.Select(Function(v) Convert.ToDouble(v)).ToList()
                    Dim sample = f.SummaryType = PivotSummaryType.StdDev OrElse f.SummaryType = PivotSummaryType.Var
                    If n.Count < If(sample, 2, 1) Then Return Nothing
                    Dim m = n.Average()
                    Dim var = n.Sum(Function(x) (x - m) * (x - m)) / (n.Count - If(sample, 1, 0))
                    Return If(f.SummaryType = PivotSummaryType.StdDev OrElse f.SummaryType = PivotSummaryType.StdDevp, Math.Sqrt(var), var)
                Case PivotSummaryType.Custom
                    Dim e As New PivotGridCustomSummaryEventArgs(f, items, Me)
                    RaiseEvent CustomSummary(Me, e)
                    Return e.CustomValue
            End Select
            Return Nothing
        End Function

        ''' <summary>Groups the prefiltered rows by row and column field values and fills the table.</summary>
        Public Sub RefreshData()
            If m_Update > 0 Then Return
            ListFields()
            Dim list = Rows()
            Dim props = If(list Is Nothing, New PropertyDescriptorCollection(Nothing), ListBindingHelper.GetListItemProperties(list))
            Dim items As New List(Of Object)
            If list IsNot Nothing Then
                For Each r In list
                    If Prefilter.Enabled AndAlso Prefilter.Criteria IsNot Nothing AndAlso Not CriteriaOperator.Fit(Prefilter.Criteria, Function(n) RawValue(r, n, props)) Then Continue For
                    items.Add(r)
                Next
            End If
            Dim rowFields = GetFieldsByArea(PivotArea.RowArea), colFields = GetFieldsByArea(PivotArea.ColumnArea), dataFields = GetFieldsByArea(PivotArea.DataArea)
            Dim keyOf = Function(r As Object, fs As List(Of PivotGridField)) String.Join(" | ", fs.Select(Function(f) f.ValueFormat.GetDisplayText(FieldValue(r, f, props))))
            Dim rowGroups = items.GroupBy(Function(r) rowFields.Select(Function(f) FieldValue(r, f, props)).ToArray(), New ValuesComparer()).OrderBy(Function(g) g.Key, New ValuesComparer()).ToList()
            Dim colGroups = items.GroupBy(Function(r) colFields.Select(Function(f) FieldValue(r, f, props)).ToArray(), New ValuesComparer()).OrderBy(Function(g) g.Key, New ValuesComparer()).ToList()
            Dim t As New DataTable()
            Dim heads As New List(Of String)
            For Each f In If(rowFields.Count = 0, New List(Of PivotGridField) From {New PivotGridField("", PivotArea.RowArea)}, rowFields)
                heads.Add(f.ToString())
            Next
            For Each cg In colGroups
                For Each df In dataFields
                    heads.Add(String.Join(" | ", cg.Key.Select(Function(v, i) colFields(i).ValueFormat.GetDisplayText(v)).Concat({If(dataFields.Count > 1 OrElse colFields.Count = 0, df.ToString(), "")}).Where(Function(x) x <> "")))
                Next
            Next
            Dim colTotals = OptionsView.ShowColumnGrandTotals AndAlso colFields.Count > 0
            If colTotals Then
                For Each df In dataFields
                    heads.Add("Grand Total" & If(dataFields.Count > 1, " | " & df.ToString(), ""))
                Next
            End If
            For i = 0 To heads.Count - 1
                t.Columns.Add(New DataColumn("c" & i, GetType(String)) With {.Caption = heads(i)})
            Next
            m_Drill.Clear()
            For ri = 0 To rowGroups.Count - 1
                Dim rg = rowGroups(ri)
                Dim dr = t.NewRow()
                For i = 0 To rowFields.Count - 1
                    dr(i) = rowFields(i).ValueFormat.GetDisplayText(rg.Key(i))
                Next
                Dim ci = RowFieldCount
                For Each cg In colGroups
                    Dim cell = rg.Intersect(cg).ToList()
                    For Each df In dataFields
                        dr(ci) = If(cell.Count = 0, "", df.CellFormat.GetDisplayText(Summarise(df, cell, props)))
                        m_Drill(Tuple.Create(ri, ci)) = cell
                        ci += 1
                    Next
                Next
                If colTotals Then
                    For Each df In dataFields
                        dr(ci) = df.CellFormat.GetDisplayText(Summarise(df, rg.ToList(), props))
                        m_Drill(Tuple.Create(ri, ci)) = rg.ToList()
                        ci += 1
                    Next
                End If
                t.Rows.Add(dr)
            Next
            If OptionsView.ShowRowGrandTotals AndAlso rowFields.Count > 0 AndAlso items.Count > 0 Then
                Dim dr = t.NewRow()
                dr(0) = "Grand Total"
                Dim ci = RowFieldCount
                For Each group In colGroups.Select(Function(g) g.ToList()).Concat(If(colTotals, {items}, {}))
                    For Each df In dataFields
                        dr(ci) = df.CellFormat.GetDisplayText(Summarise(df, group, props))
                        m_Drill(Tuple.Create(rowGroups.Count, ci)) = group
                        ci += 1
                    Next
                Next
                t.Rows.Add(dr)
            End If
            m_Result = t
            Table.Columns.Clear()
            For Each dc As DataColumn In t.Columns
                Dim c = Table.Columns(Table.Columns.Add(dc.ColumnName, dc.Caption))
                c.SortMode = DataGridViewColumnSortMode.NotSortable
                If dc.Ordinal >= RowFieldCount Then c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            For Each r As DataRow In t.Rows
                Table.Rows.Add(r.ItemArray)
            Next
        End Sub

        Private Class ValuesComparer
            Implements IEqualityComparer(Of Object()), IComparer(Of Object())
            Public Overloads Function Equals(x() As Object, y() As Object) As Boolean Implements IEqualityComparer(Of Object()).Equals
                Return Compare(x, y) = 0
            End Function
            Public Overloads Function GetHashCode(obj() As Object) As Integer Implements IEqualityComparer(Of Object()).GetHashCode
                Return obj.Aggregate(17, Function(h, v) h * 31 + If(v Is Nothing, 0, v.GetHashCode()))
            End Function
            Public Function Compare(x() As Object, y() As Object) As Integer Implements IComparer(Of Object()).Compare
                For i = 0 To Math.Min(x.Length, y.Length) - 1
                    If x(i) Is Nothing AndAlso y(i) Is Nothing Then Continue For
                    If x(i) Is Nothing Then Return -1
                    If y(i) Is Nothing Then Return 1
                    Dim c = CriteriaOperator.Compare(x(i), y(i))
                    If c <> 0 Then Return c
                Next
                Return x.Length.CompareTo(y.Length)
            End Function
        End Class

        ''' <summary>The source rows that make up a cell of the table.</summary>
        Public Function CreateDrillDownDataSource(columnIndex As Integer, rowIndex As Integer) As PivotDrillDownDataSource
            Dim rows As List(Of Object) = Nothing
            m_Drill.TryGetValue(Tuple.Create(rowIndex, columnIndex + RowFieldCount), rows)
            Return New PivotDrillDownDataSource(If(rows, New List(Of Object)))
        End Function

        Private Sub OnCellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.Button <> MouseButtons.Right Then Return
            Dim menu As New DevExpress.Utils.Menu.DXPopupMenu()
            Dim field As PivotGridField = Nothing
            Dim fs = GetFieldsByArea(PivotArea.RowArea)
            If e.ColumnIndex >= 0 AndAlso e.ColumnIndex < fs.Count Then field = fs(e.ColumnIndex)
            Dim args As New PopupMenuShowingEventArgs(If(e.RowIndex < 0, PivotGridMenuType.Header, If(e.ColumnIndex < RowFieldCount, PivotGridMenuType.FieldValue, PivotGridMenuType.Cell)), menu, field, e.ColumnIndex - RowFieldCount, e.RowIndex)
            RaiseEvent PopupMenuShowing(Me, args)
            If Not args.Allow OrElse menu.Items.Count = 0 Then Return
            menu.Show(Table, Table.PointToClient(Control.MousePosition))
        End Sub

        Public Sub RaiseFieldAreaChanged(field As PivotGridField)
            RaiseEvent FieldAreaChanged(Me, New PivotFieldEventArgs(field))
        End Sub

        ''' <summary>Lets the user type a field's unbound expression.</summary>
        Public Sub ShowUnboundExpressionEditor(field As PivotGridField)
            Dim text = InputBox("Expression:", field.ToString(), field.UnboundExpression)
            If text = "" Then Return
            field.UnboundExpression = text
            RaiseEvent FieldUnboundExpressionChanged(Me, New PivotFieldEventArgs(field))
            RefreshData()
        End Sub

        ''' <summary>Shows the field list (name, area) in the given parent, where the user can look the fields over.</summary>
        Public Sub FieldsCustomization(parent As Control)
            ' In this stub the parent's existing child controls are cleared and replaced by a
            ' plain list of field names and areas that cannot be edited. DevExpress shows its
            ' customization form there, where fields can be dragged between areas.
            RaiseEvent ShowingCustomizationForm(Me, EventArgs.Empty)
            m_FieldList = New ListBox With {.Dock = DockStyle.Fill}
            ListFields()
            parent.Controls.Clear()
            parent.Controls.Add(m_FieldList)
        End Sub

        ' The field list follows the fields as they are made and placed.
        Private Sub ListFields()
            If m_FieldList Is Nothing Then Return
            m_FieldList.Items.Clear()
            For Each f As PivotGridField In Fields
                m_FieldList.Items.Add(f.ToString() & " (" & If(f.Visible, f.Area.ToString(), "hidden") & ")")
            Next
        End Sub

        Public Sub BestFit()
            Table.AutoResizeColumns()
        End Sub

        Public Sub ShowPrintPreview()
            ' This stub only shows a modal window holding the table as tab-separated text, unlike
            ' DevExpress, which opens a print preview of the pivot grid.
            Using f As New Form With {.Text = "Print Preview", .Width = 800, .Height = 600}
                f.Controls.Add(New TextBox With {.Multiline = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both, .Text = AsText(), .Font = New Font(FontFamily.GenericMonospace, 9)})
                f.ShowDialog()
            End Using
        End Sub

        Private Function AsText() As String
            Dim sb As New Text.StringBuilder()
            If m_Result Is Nothing Then Return ""
            sb.AppendLine(String.Join(vbTab, m_Result.Columns.Cast(Of DataColumn)().Select(Function(c) c.Caption)))
            For Each r As DataRow In m_Result.Rows
                sb.AppendLine(String.Join(vbTab, r.ItemArray.Select(Function(v) Convert.ToString(v))))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Writes the pivot table as tab-separated text.</summary>
        Public Sub ExportToXlsx(path As String)
            ' DevExpress writes an Excel workbook here. This stub writes plain text to the path
            ' whatever its extension.
            IO.File.WriteAllText(path, AsText())
        End Sub
    End Class

    Public Class PivotDrillDownDataSource
        Inherits List(Of Object)
        Public Sub New(rows As IEnumerable(Of Object))
            MyBase.New(rows)
        End Sub
        Public ReadOnly Property RowCount As Integer
            Get
                Return Count
            End Get
        End Property
        Public Function GetValue(rowIndex As Integer, fieldName As String) As Object
            Dim row = Item(rowIndex)
            Dim p = TypeDescriptor.GetProperties(row).Find(fieldName, True)
            Return If(p Is Nothing, Nothing, p.GetValue(row))
        End Function
    End Class

    Public Class PivotFieldEventArgs
        Inherits EventArgs
        Public ReadOnly Property Field As PivotGridField
        Public Sub New(field As PivotGridField)
            Me.Field = field
        End Sub
    End Class
    Public Delegate Sub PivotFieldEventHandler(sender As Object, e As PivotFieldEventArgs)

    Public Class PivotCellValueEventArgs
        Inherits EventArgs
        Public ReadOnly Property ValueInfo As Object
    End Class

    Public Class PivotGridHitInfo
        Public Property ValueInfo As PivotFieldValueEventArgs
        Public Property HeaderField As PivotGridField
    End Class

    Public Class PivotFieldValueEventArgs
        Inherits PivotFieldEventArgs
        Public Property Value As Object
        Public Property ValueType As PivotGridValueType
        Public Sub New(field As PivotGridField)
            MyBase.New(field)
        End Sub
    End Class

    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public ReadOnly Property MenuType As PivotGridMenuType
        Public ReadOnly Property Menu As DevExpress.Utils.Menu.DXPopupMenu
        Public ReadOnly Property Field As PivotGridField
        Public ReadOnly Property HitInfo As New PivotGridHitInfo()
        Public Property Allow As Boolean = True
        Public ReadOnly Property ColumnIndex As Integer
        Public ReadOnly Property RowIndex As Integer
        Public Sub New(menuType As PivotGridMenuType, menu As DevExpress.Utils.Menu.DXPopupMenu, field As PivotGridField, columnIndex As Integer, rowIndex As Integer)
            Me.MenuType = menuType : Me.Menu = menu : Me.Field = field : Me.ColumnIndex = columnIndex : Me.RowIndex = rowIndex
            HitInfo.HeaderField = field
            If field IsNot Nothing Then HitInfo.ValueInfo = New PivotFieldValueEventArgs(field)
        End Sub
    End Class
    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    Public Class PivotGridCustomSummaryEventArgs
        Inherits EventArgs
        Public ReadOnly Property DataField As PivotGridField
        Public Property CustomValue As Object
        Private ReadOnly m_Rows As List(Of Object)
        Public Sub New(dataField As PivotGridField, rows As List(Of Object), owner As PivotGridControl)
            Me.DataField = dataField : m_Rows = rows
        End Sub
        Public ReadOnly Property FieldName As String
            Get
                Return DataField.FieldName
            End Get
        End Property
        Public Function CreateDrillDownDataSource() As PivotDrillDownDataSource
            Return New PivotDrillDownDataSource(m_Rows)
        End Function
    End Class
    Public Delegate Sub PivotGridCustomSummaryEventHandler(sender As Object, e As PivotGridCustomSummaryEventArgs)
End Namespace

Namespace DevExpress.XtraPivotGrid.Customization
    Public Enum CustomizationFormStyle
        Simple
        Excel2007
    End Enum
End Namespace

Namespace DevExpress.XtraPivotGrid.Localization
    Public Enum PivotGridStringId
        None
        GrandTotal
        Total
    End Enum

    Public Class PivotGridLocalizer
        Public Shared Property Active As PivotGridLocalizer = New PivotGridLocalizer()
        Public Overridable Function GetLocalizedString(id As PivotGridStringId) As String
            Return Text.RegularExpressions.Regex.Replace(id.ToString(), "(?<=[a-z])(?=[A-Z])", " ")
        End Function
    End Class
End Namespace
