' Stand-in for DevExpress.XtraGrid, written from the program's calls. GridControl hosts a Windows Forms
' DataGridView in virtual mode; the view keeps the data source's rows (filtered by criteria, sorted),
' the focused row, selection, and raises the events the program handles.
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid
    Public Enum ColumnSortMode
        [Default]
        Value
        DisplayText
        Custom
    End Enum

    ''' <summary>The grid control: shows its MainView's rows in a DataGridView.</summary>
    Public Class GridControl
        Inherits UserControl
        Implements ISupportInitialize
        Public Const NewItemRowHandle As Integer = -2147483647
        Public Const InvalidRowHandle As Integer = -2147483648
        Public Const AutoFilterRowHandle As Integer = -2147483646
        Friend ReadOnly Table As New GridTable()
        Private m_MainView As BaseView
        Private m_DataSource As Object
        Private m_DataMember As String = ""
        Public ReadOnly Property ViewCollection As New ViewCollection()
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection()
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
        ''' <summary>
        ''' Setting this to true shows nothing in this stub, and EmbeddedNavigator is a plain empty
        ''' Control, unlike DevExpress, which shows a record navigator bar along the bottom of the
        ''' grid when this is true.
        ''' </summary>
        Public Property UseEmbeddedNavigator As Boolean
        Public Property ShowOnlyPredefinedDetails As Boolean
        Private m_ToolTips As ToolTipController
        Public Property ToolTipController As ToolTipController
            Get
                Return m_ToolTips
            End Get
            Set(value As ToolTipController)
                m_ToolTips = value
                value?.Attach(Table, Me)
            End Set
        End Property
        Public ReadOnly Property EmbeddedNavigator As New Control()

        Public Sub New()
            Table.Dock = DockStyle.Fill
            Table.VirtualMode = True
            Table.AllowUserToAddRows = False
            Table.AllowUserToDeleteRows = False
            Table.AutoGenerateColumns = False
            Table.RowHeadersWidth = 24
            Table.SelectionMode = DataGridViewSelectionMode.CellSelect
            Table.BackgroundColor = SystemColors.Window
            Controls.Add(Table)
        End Sub

        Public Property MainView As BaseView
            Get
                Return m_MainView
            End Get
            Set(value As BaseView)
                If m_MainView Is value Then Return
                If m_MainView IsNot Nothing Then m_MainView.Detach()
                m_MainView = value
                If value Is Nothing Then Return
                If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                value.SetGridControl(Me)
                value.Attach()
            End Set
        End Property

        Public ReadOnly Property FocusedView As BaseView
            Get
                Return m_MainView
            End Get
        End Property

        Public ReadOnly Property DefaultView As BaseView
            Get
                Return m_MainView
            End Get
        End Property

        Public Property DataSource As Object
            Get
                Return m_DataSource
            End Get
            Set(value As Object)
                m_DataSource = value
                RefreshDataSource()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return m_DataMember
            End Get
            Set(value As String)
                m_DataMember = If(value, "")
                RefreshDataSource()
            End Set
        End Property

        ''' <summary>The list of rows the data source and member stand for.</summary>
        Friend Function DataList() As IList
            If m_DataSource Is Nothing Then Return Nothing
            Dim l = ListBindingHelper.GetList(m_DataSource, m_DataMember)
            Return TryCast(l, IList)
        End Function

        Private m_MouseDownPassed As Boolean

        Friend Function PassMouseDown(e As MouseEventArgs) As Boolean
            m_MouseDownPassed = False
            OnMouseDown(e)
            Return m_MouseDownPassed
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            m_MouseDownPassed = True
            MyBase.OnMouseDown(e)
        End Sub

        Public Sub RefreshDataSource()
            For Each v In ViewCollection
                Dim cv = TryCast(v, ColumnView)
                If cv IsNot Nothing AndAlso cv.GridControl Is Me Then cv.OnDataSourceChanged()
            Next
        End Sub

        Public Sub BeginUpdate()
            Table.SuspendLayout()
        End Sub

        Public Sub EndUpdate()
            Table.ResumeLayout()
            Table.Invalidate()
        End Sub

        Public Sub ForceInitialize()
            If m_MainView IsNot Nothing Then DirectCast(m_MainView, ColumnView).OnDataSourceChanged()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ForceInitialize()
        End Sub

        Public Function GetViewAt(p As Point) As BaseView
            Return If(ClientRectangle.Contains(p), m_MainView, Nothing)
        End Function

        Public Sub ShowPrintPreview()
            Dim cv = TryCast(m_MainView, ColumnView)
            If cv IsNot Nothing Then cv.ShowPrintPreview()
        End Sub

        Public Sub ExportToXlsx(path As String)
            DirectCast(m_MainView, ColumnView).ExportToXlsx(path)
        End Sub

        ''' <summary>
        ''' In this stub, ExportToXls writes the same xlsx output as ExportToXlsx to the given path,
        ''' unlike DevExpress, which writes the older binary XLS format here.
        ''' </summary>
        Public Sub ExportToXls(path As String)
            DirectCast(m_MainView, ColumnView).ExportToXlsx(path)
        End Sub
    End Class

    ''' <summary>The DataGridView inside the grid; creating its handle must not move the view's focused row.</summary>
    Friend Class GridTable
        Inherits DataGridView
        Friend Property Rebinding As Boolean
        ''' <summary>A mouse-down goes to the grid control first (OnMouseDown may be overridden); the table handles it when the grid passes it on.</summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim g = TryCast(Parent, GridControl)
            If g Is Nothing OrElse g.PassMouseDown(e) Then MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            Rebind(Sub() MyBase.OnHandleCreated(e))
        End Sub
        Protected Overrides Sub OnBindingContextChanged(e As EventArgs)
            Rebind(Sub() MyBase.OnBindingContextChanged(e))
        End Sub
        ''' <summary>Runs a base step that rebinds the table, then puts the view's focused row back.</summary>
        Private Sub Rebind(baseStep As Action)
            Rebinding = True
            Try
                baseStep()
            Finally
                Rebinding = False
            End Try
            Dim g = TryCast(Parent, GridControl)
            Dim v = TryCast(g?.MainView, ColumnView)
            If v IsNot Nothing Then v.RestoreFocus()
        End Sub
    End Class

    Public Class ViewCollection
        Inherits List(Of BaseView)
    End Class

    Public Class GridSummaryItem
        Public Property FieldName As String = ""
        Public Property SummaryType As SummaryItemType
        Public Property DisplayFormat As String = ""
        Public Property Tag As Object
        Public Sub New()
        End Sub
        Public Sub New(summaryType As SummaryItemType, fieldName As String, displayFormat As String)
            Me.SummaryType = summaryType : Me.FieldName = fieldName : Me.DisplayFormat = displayFormat
        End Sub
        ''' <summary>Sums, counts, averages... the field over the rows.</summary>
        Friend Function Calculate(values As IEnumerable(Of Object)) As Object
            Dim nums = values.Where(Function(v) v IsNot Nothing AndAlso Not Convert.IsDBNull(v)).ToList()
            Select Case SummaryType
                Case SummaryItemType.Count : Return nums.Count
                Case SummaryItemType.Sum : Return nums.Sum(Function(v) Convert.ToDecimal(v))
                Case SummaryItemType.Average : Return If(nums.Count = 0, Nothing, CObj(nums.Average(Function(v) Convert.ToDecimal(v))))
                Case SummaryItemType.Min : Return If(nums.Count = 0, Nothing, nums.Min())
                Case SummaryItemType.Max : Return If(nums.Count = 0, Nothing, nums.Max())
            End Select
            Return Nothing
        End Function
    End Class

    Public Class GridGroupSummaryItem
        Inherits GridSummaryItem
        Public Property ShowInGroupColumnFooter As GridColumn
        Public Sub New()
        End Sub
        Public Sub New(summaryType As SummaryItemType, fieldName As String, showInGroupColumnFooter As GridColumn, displayFormat As String)
            MyBase.New(summaryType, fieldName, displayFormat)
            Me.ShowInGroupColumnFooter = showInGroupColumnFooter
        End Sub
        Public Sub New(summaryType As SummaryItemType, fieldName As String, showInGroupColumnFooter As GridColumn, displayFormat As String, tag As Object)
            Me.New(summaryType, fieldName, showInGroupColumnFooter, displayFormat)
            Me.Tag = tag
        End Sub
    End Class

    Public Class GridColumnSummaryItem
        Inherits GridSummaryItem
        Public Sub New()
        End Sub
        Public Sub New(summaryType As SummaryItemType, fieldName As String, displayFormat As String)
            MyBase.New(summaryType, fieldName, displayFormat)
        End Sub
    End Class

    Public Class GridGroupSummaryItemCollection
        Inherits List(Of GridSummaryItem)
        Public Sub New()
        End Sub
        Public Sub New(view As ColumnView)
        End Sub
        Public Overloads Function Add(summaryType As SummaryItemType, fieldName As String, showInGroupColumnFooter As GridColumn, displayFormat As String) As GridGroupSummaryItem
            Dim i As New GridGroupSummaryItem(summaryType, fieldName, showInGroupColumnFooter, displayFormat)
            Add(i)
            Return i
        End Function
        Public Overloads Sub AddRange(items() As GridSummaryItem)
            MyBase.AddRange(items)
        End Sub
        Public Sub Assign(source As GridGroupSummaryItemCollection)
            Clear()
            AddRange(source)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Localization
    Public Enum GridStringId
        None
        MenuColumnAutoFilterRow
        FindControlFindButton
        MenuColumnClearSorting
        MenuColumnSortAscending
        MenuColumnSortDescending
        MenuColumnGroup
        MenuColumnRemoveColumn
        MenuColumnColumnCustomization
        MenuColumnBestFit
        MenuColumnFilterEditor
        MenuColumnFindFilterShow
    End Enum

    Public Class GridLocalizer
        Public Shared Property Active As GridLocalizer = New GridLocalizer()
        ''' <summary>
        ''' This stub builds the text from the enum member's name instead of looking it up in a
        ''' string table as DevExpress does, so the result is never translated:
        ''' MenuColumnSortAscending loses its 10-character MenuColumn prefix to give SortAscending,
        ''' and the regex puts a space before each capital that follows a lowercase letter, giving
        ''' Sort Ascending. A name with neither prefix, such as None, is only split.
        ''' </summary>
        Public Overridable Function GetLocalizedString(id As GridStringId) As String
            Dim n = id.ToString()
            If n.StartsWith("MenuColumn") Then n = n.Substring(10)
            If n.StartsWith("FindControl") Then n = n.Substring(11)
            Return Text.RegularExpressions.Regex.Replace(n, "(?<=[a-z])(?=[A-Z])", " ")
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns
    Public Enum FixedStyle
        None
        Left
        Right
    End Enum

    Public Class OptionsColumn
        Friend m_Column As GridColumn
        Private m_AllowEdit As Boolean = True

        ''' <summary>Set after the columns are laid out (as on a change of the focused row), it reaches the table's column.</summary>
        Public Property AllowEdit As Boolean
            Get
                Return m_AllowEdit
            End Get
            Set(value As Boolean)
                If m_AllowEdit = value Then Return
                m_AllowEdit = value
                m_Column?.m_View?.ColumnsChanged()
            End Set
        End Property
        Public Property AllowFocus As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property AllowShowHide As Boolean = True
        Public Property AllowSize As Boolean = True
        Public Property AllowSort As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowGroup As DefaultBoolean = DefaultBoolean.Default
        Public Property FixedWidth As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property ShowCaption As Boolean = True
        Public Property ShowInCustomizationForm As Boolean = True
        Public Property AllowIncrementalSearch As Boolean = True
        Public Property TabStop As Boolean = True
    End Class

    Public Class OptionsColumnFilter
        Public Property AllowFilter As Boolean = True
        Public Property AllowAutoFilter As Boolean = True
        Public Property FilterPopupMode As Integer
    End Class

    ''' <summary>A grid column: field, caption, format, editor and sort state.</summary>
    Public Class GridColumn
        Inherits Component
        Private m_Visible As Boolean
        Private m_VisibleIndex As Integer = -1
        Private m_Width As Integer = 75
        Private m_Caption As String = ""
        Private m_SortOrder As ColumnSortOrder
        Friend m_View As ColumnView
        Public Property Name As String = ""
        Public Property FieldName As String = ""
        Public Property Tag As Object
        Public Property ToolTip As String
        Public Property ColumnEdit As RepositoryItem
        Public Property UnboundType As UnboundColumnType
        Public Property UnboundExpression As String = ""
        Public Property SortMode As ColumnSortMode
        Public Property SortIndex As Integer = -1
        Public Property GroupIndex As Integer = -1
        Public Property MinWidth As Integer = 20
        Public Property MaxWidth As Integer
        Public Property Fixed As FixedStyle
        Public Property ImageIndex As Integer = -1
        Public Property ShowUnboundExpressionMenu As Boolean
        Public Property FilterMode As Integer
        Public Property FieldNameSortGroup As String = ""
        Public Property Image As Image
        Public Property ImageAlignment As StringAlignment
        Public Property ShowButtonMode As ShowButtonModeEnum
        Public ReadOnly Property DisplayFormat As New FormatInfo()
        Public ReadOnly Property GroupFormat As New FormatInfo()
        Public ReadOnly Property AppearanceCell As New AppearanceObject()
        Public ReadOnly Property AppearanceHeader As New AppearanceObject()
        Public ReadOnly Property OptionsColumn As New OptionsColumn() With {.m_Column = Me}
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter()
        Public ReadOnly Property Summary As New List(Of GridSummaryItem)
        Public Property SummaryItem As New GridColumnSummaryItem()

        Public Sub New()
        End Sub

        Public ReadOnly Property View As ColumnView
            Get
                Return m_View
            End Get
        End Property

        Public Property Caption As String
            Get
                Return m_Caption
            End Get
            Set(value As String)
                m_Caption = value
                m_View?.LayoutChanged()
            End Set
        End Property

        Public ReadOnly Property CustomizationCaption As String
            Get
                Return GetCaption()
            End Get
        End Property

        Public Function GetCaption() As String
            Return If(String.IsNullOrEmpty(m_Caption), FieldName, m_Caption)
        End Function

        Public Function GetTextCaption() As String
            Return GetCaption()
        End Function

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                If m_Visible = value Then Return
                m_Visible = value
                If value AndAlso m_VisibleIndex < 0 Then m_VisibleIndex = If(m_View Is Nothing, 0, m_View.VisibleColumns.Count)
                If Not value Then m_VisibleIndex = -1
                m_View?.ColumnsChanged()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return If(m_Visible, m_VisibleIndex, -1)
            End Get
            Set(value As Integer)
                m_VisibleIndex = value
                m_Visible = value >= 0
                m_View?.ColumnsChanged()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return m_Width
            End Get
            Set(value As Integer)
                m_Width = value
                m_View?.LayoutChanged()
            End Set
        End Property

        Public ReadOnly Property VisibleWidth As Integer
            Get
                Return If(m_Visible, m_Width, 0)
            End Get
        End Property

        Public Property SortOrder As ColumnSortOrder
            Get
                Return m_SortOrder
            End Get
            Set(value As ColumnSortOrder)
                m_SortOrder = value
                m_View?.SortInfo.SetColumn(Me, value)
            End Set
        End Property

        Public ReadOnly Property AbsoluteIndex As Integer
            Get
                Return If(m_View Is Nothing, -1, m_View.Columns.IndexOf(Me))
            End Get
        End Property

        Public ReadOnly Property ColumnType As Type
            Get
                Return If(m_View Is Nothing, GetType(Object), m_View.ColumnType(Me))
            End Get
        End Property

        Public ReadOnly Property ColumnHandle As Integer
            Get
                Return AbsoluteIndex
            End Get
        End Property

        ''' <summary>
        ''' With no ColumnEdit set, this stub always returns a new text editor, even for Boolean or
        ''' date columns, unlike DevExpress, which picks a default editor that suits the column's
        ''' data type, such as a check box for Boolean values.
        ''' </summary>
        Public ReadOnly Property RealColumnEdit As RepositoryItem
            Get
                Return If(ColumnEdit, New RepositoryItemTextEdit())
            End Get
        End Property

        Public Sub BestFit()
            m_View?.BestFitColumn(Me)
        End Sub

        Public ReadOnly Property [ReadOnly] As Boolean
            Get
                Return OptionsColumn.ReadOnly OrElse Not OptionsColumn.AllowEdit
            End Get
        End Property

        ''' <summary>Groups by the column: it goes to the front of the view's sort order as a group.</summary>
        Public Sub Group()
            If m_View Is Nothing Then Return
            Dim s = m_View.SortInfo.Cast(Of GridColumnSortInfo)().Where(Function(x) x.Column IsNot Me).ToList()
            Dim g = m_View.SortInfo.GroupCount
            s.Insert(Math.Min(g, s.Count), New GridColumnSortInfo(Me, If(m_SortOrder = ColumnSortOrder.None, ColumnSortOrder.Ascending, m_SortOrder)))
            m_View.SortInfo.ClearAndAddRange(s.ToArray(), g + 1)
            GroupIndex = g
        End Sub

        Public Sub UnGroup()
            If m_View Is Nothing OrElse GroupIndex < 0 Then Return
            Dim s = m_View.SortInfo.Cast(Of GridColumnSortInfo)().Where(Function(x) x.Column IsNot Me).ToList()
            m_View.SortInfo.ClearAndAddRange(s.ToArray(), Math.Max(0, m_View.SortInfo.GroupCount - 1))
            GroupIndex = -1
        End Sub

        Public ReadOnly Property Images As Object
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return GetCaption()
        End Function
    End Class

    Public Class GridColumnCollection
        Inherits CollectionBase
        Implements IEnumerable(Of GridColumn)
        Private ReadOnly m_View As ColumnView
        Public Sub New(view As ColumnView)
            m_View = view
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As GridColumn
            Get
                Return DirectCast(List(index), GridColumn)
            End Get
        End Property
        Default Public ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property
        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            For Each c As GridColumn In List
                If String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Function
        Public Function ColumnByName(name As String) As GridColumn
            For Each c As GridColumn In List
                If c.Name = name Then Return c
            Next
            Return Nothing
        End Function
        Public Function Add() As GridColumn
            Dim c = m_View.CreateColumn()
            Add(c)
            Return c
        End Function
        Public Function Add(column As GridColumn) As Integer
            column.m_View = m_View
            Dim i = List.Add(column)
            m_View.ColumnsChanged()
            Return i
        End Function
        Public Function AddField(fieldName As String) As GridColumn
            Dim c = m_View.CreateColumn()
            c.FieldName = fieldName
            c.Name = "col" & fieldName
            Add(c)
            Return c
        End Function
        Public Function AddVisible(fieldName As String) As GridColumn
            Return AddVisible(fieldName, fieldName)
        End Function
        Public Function AddVisible(fieldName As String, caption As String) As GridColumn
            Dim c = AddField(fieldName)
            c.Caption = caption
            c.Visible = True
            Return c
        End Function
        Public Sub AddRange(columns() As GridColumn)
            For Each c In columns
                c.m_View = m_View
                List.Add(c)
            Next
            m_View.ColumnsChanged()
        End Sub
        Public Sub Remove(column As GridColumn)
            List.Remove(column)
            m_View.ColumnsChanged()
        End Sub
        Public Function Contains(column As GridColumn) As Boolean
            Return List.Contains(column)
        End Function
        Public Function IndexOf(column As GridColumn) As Integer
            Return List.IndexOf(column)
        End Function
        Protected Overrides Sub OnClearComplete()
            m_View.ColumnsChanged()
        End Sub
        Private Function GetTypedEnumerator() As IEnumerator(Of GridColumn) Implements IEnumerable(Of GridColumn).GetEnumerator
            Return InnerList.Cast(Of GridColumn)().GetEnumerator()
        End Function
    End Class

    Public Class GridColumnSortInfo
        Public Property Column As GridColumn
        Public Property SortOrder As ColumnSortOrder
        Public ReadOnly Property IsGrouped As Boolean
            Get
                Return Column IsNot Nothing AndAlso Column.GroupIndex >= 0
            End Get
        End Property
        Public Sub New()
        End Sub
        Public Sub New(column As GridColumn, sortOrder As ColumnSortOrder)
            Me.Column = column : Me.SortOrder = sortOrder
        End Sub
    End Class

    ''' <summary>The view's sort and group order; a change re-sorts the rows.</summary>
    Public Class GridColumnSortInfoCollection
        Inherits CollectionBase
        Implements IEnumerable(Of GridColumnSortInfo)
        Private ReadOnly m_View As ColumnView
        Private m_Lock As Integer
        Public Property GroupCount As Integer
        Public Sub New(view As ColumnView)
            m_View = view
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As GridColumnSortInfo
            Get
                Return DirectCast(List(index), GridColumnSortInfo)
            End Get
        End Property
        Default Public ReadOnly Property Item(column As GridColumn) As GridColumnSortInfo
            Get
                For Each s As GridColumnSortInfo In List
                    If s.Column Is column Then Return s
                Next
                Return Nothing
            End Get
        End Property
        Public Function Add(info As GridColumnSortInfo) As Integer
            Dim i = List.Add(info)
            Changed()
            Return i
        End Function
        Public Function Add(column As GridColumn, order As ColumnSortOrder) As Integer
            Return Add(New GridColumnSortInfo(column, order))
        End Function
        Public Sub AddRange(infos() As GridColumnSortInfo)
            For Each i In infos
                List.Add(i)
            Next
            Changed()
        End Sub
        Public Sub ClearAndAddRange(infos() As GridColumnSortInfo)
            ClearAndAddRange(infos, 0)
        End Sub
        Public Sub ClearAndAddRange(infos() As GridColumnSortInfo, groupCount As Integer)
            m_Lock += 1
            List.Clear()
            m_Lock -= 1
            Me.GroupCount = groupCount
            AddRange(infos)
        End Sub
        Public Sub Remove(info As GridColumnSortInfo)
            List.Remove(info)
            Changed()
        End Sub
        Friend Sub SetColumn(column As GridColumn, order As ColumnSortOrder)
            Dim existing = Item(column)
            m_Lock += 1
            If existing IsNot Nothing Then List.Remove(existing)
            If order <> ColumnSortOrder.None Then List.Add(New GridColumnSortInfo(column, order))
            m_Lock -= 1
            Changed()
        End Sub
        Protected Overrides Sub OnClearComplete()
            Changed()
        End Sub
        Public Sub BeginUpdate()
            m_Lock += 1
        End Sub
        Public Sub EndUpdate()
            m_Lock -= 1
            Changed()
        End Sub
        Private Sub Changed()
            If m_Lock = 0 Then m_View.SortChanged()
        End Sub
        Private Function GetTypedEnumerator() As IEnumerator(Of GridColumnSortInfo) Implements IEnumerable(Of GridColumnSortInfo).GetEnumerator
            Return InnerList.Cast(Of GridColumnSortInfo)().GetEnumerator()
        End Function
    End Class

    Public Class GroupSummarySortInfo
        Public Property SummaryItem As GridSummaryItem
        Public Property GroupColumn As GridColumn
        Public Property SortOrder As ColumnSortOrder
        Public Sub New()
        End Sub
        Public Sub New(summaryItem As GridSummaryItem, groupColumn As GridColumn, sortOrder As ColumnSortOrder)
            Me.SummaryItem = summaryItem : Me.GroupColumn = groupColumn : Me.SortOrder = sortOrder
        End Sub
    End Class

    Public Class GroupSummarySortInfoCollection
        Inherits List(Of GroupSummarySortInfo)
        Public Sub New()
        End Sub
        Public Sub New(view As GridView)
        End Sub
        Public Sub ClearAndAddRange(infos() As GroupSummarySortInfo)
            Clear()
            AddRange(infos)
        End Sub
        Public Overloads Function Add(summaryItem As GridSummaryItem, sortOrder As ColumnSortOrder, groupColumn As GridColumn) As GroupSummarySortInfo
            Dim i As New GroupSummarySortInfo(summaryItem, groupColumn, sortOrder)
            Add(i)
            Return i
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Menu
    Public Class GridViewMenu
        Inherits DevExpress.Utils.Menu.DXPopupMenu
        Public ReadOnly Property View As GridView
        Public Sub New(view As GridView)
            Me.View = view
        End Sub
        Public Overridable Sub Init(column As GridColumn)
        End Sub
    End Class

    Public Class GridViewColumnMenu
        Inherits GridViewMenu
        Public ReadOnly Property Column As GridColumn
        ''' <summary>
        ''' In this stub the menu holds only the sort ascending, sort descending and clear sorting
        ''' items, unlike the DevExpress column header menu, which also offers items such as
        ''' grouping, the column chooser and best fit.
        ''' </summary>
        Public Sub New(view As GridView, column As GridColumn)
            MyBase.New(view)
            Me.Column = column
            Items.Add(New DevExpress.Utils.Menu.DXMenuItem(DevExpress.XtraGrid.Localization.GridLocalizer.Active.GetLocalizedString(DevExpress.XtraGrid.Localization.GridStringId.MenuColumnSortAscending), Sub() column.SortOrder = ColumnSortOrder.Ascending))
            Items.Add(New DevExpress.Utils.Menu.DXMenuItem(DevExpress.XtraGrid.Localization.GridLocalizer.Active.GetLocalizedString(DevExpress.XtraGrid.Localization.GridStringId.MenuColumnSortDescending), Sub() column.SortOrder = ColumnSortOrder.Descending))
            Items.Add(New DevExpress.Utils.Menu.DXMenuItem(DevExpress.XtraGrid.Localization.GridLocalizer.Active.GetLocalizedString(DevExpress.XtraGrid.Localization.GridStringId.MenuColumnClearSorting), Sub() view.SortInfo.Clear()))
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Drawing
    Public Class GridColumnInfoArgs
        Inherits DevExpress.Utils.Drawing.ObjectInfoArgs
        Public Property Column As GridColumn
        Public Property Caption As String
        Public Property CaptionRect As Rectangle
        Public ReadOnly Property InnerElements As New DevExpress.Utils.Drawing.DrawElementInfoCollection()
        Public Property HeaderPosition As Integer
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Controls
    Public Class FindControl
        Inherits UserControl
        Public ReadOnly Property FindEdit As New DevExpress.XtraEditors.TextEdit()
    End Class
End Namespace
