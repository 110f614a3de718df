' Stand-in for DevExpress.XtraGrid.Views (Base, Grid, BandedGrid and their ViewInfo/Handler parts),
' written from the program's calls. A view keeps the rows of its grid's data source, filtered by
' ActiveFilterCriteria and sorted by SortInfo; row handles are positions in that list.
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace DevExpress.XtraGrid.Views.Base
    ''' <summary>
    ''' Grid views that keep the rows of their grid's data source as a list of list indexes,
    ''' filtered by ActiveFilterCriteria and CustomRowFilter and then sorted by SortInfo, so that a
    ''' row handle is a position in that list. The grid's DataGridView table receives its columns
    ''' from FillTable and asks for each cell's value through CellValueNeeded. ColumnView holds the
    ''' data, focus, selection and editing, and follows the table's events back into its own.
    ''' GridView adds options and drawing events, and the banded views pick the shown columns
    ''' through their bands. RefreshData and FillTable are held off while BeginUpdate calls
    ''' outnumber the matching end calls, and run when the count falls back to zero.
    ''' </summary>
    Public Enum ScrollVisibility
        Never
        Always
        Auto
    End Enum

    Public Enum ShowFilterPanelMode
        [Default]
        ShowAlways
        Never
    End Enum

    Public Enum ShowButtonModeEnum
        [Default]
        ShowAlways
        ShowForFocusedRow
        ShowForFocusedCell
        ShowOnlyInEditor
    End Enum

    Public Enum ExceptionMode
        DisplayError
        ThrowException
        NoAction
        Ignore
    End Enum

    Public Class ViewAppearances
        Public ReadOnly Property Row As New AppearanceObject()
        Public ReadOnly Property EvenRow As New AppearanceObject()
        Public ReadOnly Property OddRow As New AppearanceObject()
        Public ReadOnly Property FocusedRow As New AppearanceObject()
        Public ReadOnly Property FocusedCell As New AppearanceObject()
        Public ReadOnly Property SelectedRow As New AppearanceObject()
        Public ReadOnly Property HeaderPanel As New AppearanceObject()
        Public ReadOnly Property RowSeparator As New AppearanceObject()
        Public ReadOnly Property FooterPanel As New AppearanceObject()
        Public ReadOnly Property GroupRow As New AppearanceObject()
        Public ReadOnly Property Empty As New AppearanceObject()
        Public ReadOnly Property HideSelectionRow As New AppearanceObject()
        Public ReadOnly Property BandPanel As New AppearanceObject()
    End Class

    ''' <summary>Base of the grid's views.</summary>
    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Private m_Grid As GridControl
        Private m_Update As Integer
        Public Property Name As String = ""
        Public Property Tag As Object
        Public ReadOnly Property Appearance As New ViewAppearances()
        Public Property DetailHeight As Integer = 350
        Public Property ViewCaption As String = ""

        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyUp As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event MouseMove As MouseEventHandler
        Public Event GotFocus As EventHandler
        Public Event LostFocus As EventHandler
        Public Event Layout As EventHandler

        Public Property GridControl As GridControl
            Get
                Return m_Grid
            End Get
            Set(value As GridControl)
                m_Grid = value
            End Set
        End Property

        Friend Sub SetGridControl(g As GridControl)
            m_Grid = g
        End Sub

        Friend ReadOnly Property Table As DataGridView
            Get
                Return If(m_Grid Is Nothing OrElse m_Grid.MainView IsNot Me, Nothing, m_Grid.Table)
            End Get
        End Property

        Friend Overridable Sub Attach()
            Dim t = m_Grid.Table
            AddHandler t.Click, AddressOf OnTableClick
            AddHandler t.DoubleClick, AddressOf OnTableDoubleClick
            AddHandler t.KeyDown, AddressOf OnTableKeyDown
            AddHandler t.KeyUp, AddressOf OnTableKeyUp
            AddHandler t.KeyPress, AddressOf OnTableKeyPress
            AddHandler t.MouseDown, AddressOf OnTableMouseDown
            AddHandler t.MouseUp, AddressOf OnTableMouseUp
            AddHandler t.MouseMove, AddressOf OnTableMouseMove
            AddHandler t.GotFocus, AddressOf OnTableGotFocus
            AddHandler t.LostFocus, AddressOf OnTableLostFocus
        End Sub

        Friend Overridable Sub Detach()
            Dim t = m_Grid.Table
            RemoveHandler t.Click, AddressOf OnTableClick
            RemoveHandler t.DoubleClick, AddressOf OnTableDoubleClick
            RemoveHandler t.KeyDown, AddressOf OnTableKeyDown
            RemoveHandler t.KeyUp, AddressOf OnTableKeyUp
            RemoveHandler t.KeyPress, AddressOf OnTableKeyPress
            RemoveHandler t.MouseDown, AddressOf OnTableMouseDown
            RemoveHandler t.MouseUp, AddressOf OnTableMouseUp
            RemoveHandler t.MouseMove, AddressOf OnTableMouseMove
            RemoveHandler t.GotFocus, AddressOf OnTableGotFocus
            RemoveHandler t.LostFocus, AddressOf OnTableLostFocus
        End Sub

        Private Sub OnTableClick(s As Object, e As EventArgs)
            RaiseEvent Click(Me, DXMouseEventArgs.GetMouseArgs(e))
        End Sub
        Private Sub OnTableDoubleClick(s As Object, e As EventArgs)
            Dim p = m_Grid.Table.PointToClient(Control.MousePosition)
            RaiseEvent DoubleClick(Me, New DXMouseEventArgs(MouseButtons.Left, 2, p.X, p.Y, 0))
        End Sub
        Private Sub OnTableKeyDown(s As Object, e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub
        Private Sub OnTableKeyUp(s As Object, e As KeyEventArgs)
            RaiseEvent KeyUp(Me, e)
        End Sub
        Private Sub OnTableKeyPress(s As Object, e As KeyPressEventArgs)
            RaiseEvent KeyPress(Me, e)
        End Sub
        Private Sub OnTableMouseDown(s As Object, e As MouseEventArgs)
            RaiseEvent MouseDown(Me, New DXMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta))
        End Sub
        Private Sub OnTableMouseUp(s As Object, e As MouseEventArgs)
            RaiseEvent MouseUp(Me, New DXMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta))
        End Sub
        Private Sub OnTableMouseMove(s As Object, e As MouseEventArgs)
            RaiseEvent MouseMove(Me, e)
        End Sub
        Private Sub OnTableGotFocus(s As Object, e As EventArgs)
            RaiseEvent GotFocus(Me, e)
        End Sub
        Private Sub OnTableLostFocus(s As Object, e As EventArgs)
            RaiseEvent LostFocus(Me, e)
        End Sub

        Public Overridable Sub BeginUpdate()
            m_Update += 1
        End Sub

        Public Overridable Sub EndUpdate()
            m_Update = Math.Max(0, m_Update - 1)
            If m_Update = 0 Then LayoutChanged()
        End Sub

        Public Sub BeginDataUpdate()
            BeginUpdate()
        End Sub

        Public Sub EndDataUpdate()
            m_Update = Math.Max(0, m_Update - 1)
            If m_Update = 0 Then RefreshData()
        End Sub

        Public Sub BeginSort()
            BeginUpdate()
        End Sub

        Public Sub EndSort()
            EndDataUpdate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        Protected ReadOnly Property IsLocked As Boolean
            Get
                Return m_Update > 0
            End Get
        End Property

        Public Overridable Sub LayoutChanged()
            RaiseEvent Layout(Me, EventArgs.Empty)
        End Sub

        Public Sub Invalidate()
            Table?.Invalidate()
        End Sub

        Public Overridable Sub RefreshData()
        End Sub

        Public Overridable Sub CloseEditor()
        End Sub

        Public Overridable Function GetViewInfo() As Object
            Return Nothing
        End Function

        Public Function IsFocusedView() As Boolean
            Return Table IsNot Nothing AndAlso Table.Focused
        End Function

        Public Sub Focus()
            Table?.Focus()
        End Sub
    End Class

    ''' <summary>A view with columns over the data source's rows.</summary>
    Public MustInherit Class ColumnView
        Inherits BaseView
        Private m_Source As IList
        Private m_Props As PropertyDescriptorCollection
        Private m_Rows As New List(Of Integer)
        Private m_Focused As Integer = GridControl.InvalidRowHandle
        Private m_FocusedColumn As GridColumn
        Private m_Filter As CriteriaOperator
        Private m_FilterEnabled As Boolean = True
        Private m_Filling As Boolean
        Private ReadOnly m_ColumnErrors As New Dictionary(Of GridColumn, String)
        Private m_Editor As DevExpress.XtraEditors.BaseEdit
        Private m_EditorTyped As Boolean
        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property SortInfo As GridColumnSortInfoCollection
        Public ReadOnly Property GroupSummary As New GridGroupSummaryItemCollection()

        Public Event FocusedRowChanged As FocusedRowChangedEventHandler
        Public Event FocusedColumnChanged As FocusedColumnChangedEventHandler
        Public Event CellValueChanged As CellValueChangedEventHandler
        Public Event CellValueChanging As CellValueChangedEventHandler
        Public Event CustomColumnDisplayText As CustomColumnDisplayTextEventHandler
        Public Event CustomUnboundColumnData As CustomColumnDataEventHandler
        Public Event CustomColumnSort As CustomColumnSortEventHandler
        Public Event CustomRowFilter As RowFilterEventHandler
        Public Event SelectionChanged As SelectionChangedEventHandler
        Public Event ValidateRow As ValidateRowEventHandler
        Public Event InvalidRowException As InvalidRowExceptionEventHandler
        Public Event BeforeLeaveRow As RowAllowEventHandler
        Public Event ShowingEditor As CancelEventHandler
        Public Event ShownEditor As EventHandler
        Public Event HiddenEditor As EventHandler
        Public Event ColumnFilterChanged As EventHandler
        Public Event EndSorting As EventHandler
        Public Event RowCountChanged As EventHandler
        Public Event TopRowChanged As EventHandler
        Public Event ColumnWidthChanged As ColumnEventHandler
        Public Event ColumnPositionChanged As EventHandler
        Public Event InitNewRow As DevExpress.XtraGrid.Views.Grid.InitNewRowEventHandler

        Public Sub New()
            Columns = CreateColumnCollection()
            SortInfo = New GridColumnSortInfoCollection(Me)
        End Sub

        Friend Overridable Function CreateColumnCollection() As GridColumnCollection
            Return New GridColumnCollection(Me)
        End Function

        Friend Overridable Function CreateColumn() As GridColumn
            Return New GridColumn()
        End Function

        ' ---- data ----

        ''' <summary>Follows the list's changes: rows added, removed or reset rebuild the view; a changed row repaints.</summary>
        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            If e.ListChangedType = ListChangedType.ItemChanged Then
                Table?.Invalidate()
            ElseIf e.ListChangedType <> ListChangedType.PropertyDescriptorAdded AndAlso e.ListChangedType <> ListChangedType.PropertyDescriptorChanged AndAlso e.ListChangedType <> ListChangedType.PropertyDescriptorDeleted Then
                RefreshData()
            End If
        End Sub

        Private Sub OnCollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
            RefreshData()
        End Sub

        Friend Sub OnDataSourceChanged()
            Dim oldBinding = TryCast(m_Source, IBindingList)
            If oldBinding IsNot Nothing Then RemoveHandler oldBinding.ListChanged, AddressOf OnListChanged
            Dim oldNotify = TryCast(m_Source, Specialized.INotifyCollectionChanged)
            If oldNotify IsNot Nothing Then RemoveHandler oldNotify.CollectionChanged, AddressOf OnCollectionChanged
            m_Source = GridControl?.DataList()
            Dim binding = TryCast(m_Source, IBindingList)
            Dim notify = TryCast(m_Source, Specialized.INotifyCollectionChanged)
            If binding IsNot Nothing Then
                AddHandler binding.ListChanged, AddressOf OnListChanged
            ElseIf notify IsNot Nothing Then
                AddHandler notify.CollectionChanged, AddressOf OnCollectionChanged
            End If
            m_Props = If(m_Source Is Nothing, Nothing, ListBindingHelper.GetListItemProperties(m_Source))
            If m_Props IsNot Nothing AndAlso Columns.Count = 0 AndAlso AutoPopulate Then PopulateColumns()
            RefreshData()
        End Sub

        Protected Overridable ReadOnly Property AutoPopulate As Boolean
            Get
                Return True
            End Get
        End Property

        Public Property DataSource As Object
            Get
                Return GridControl?.DataSource
            End Get
            Set(value As Object)
                If GridControl IsNot Nothing Then GridControl.DataSource = value
            End Set
        End Property

        Public Sub PopulateColumns()
            If m_Props Is Nothing Then Return
            BeginUpdate()
            Columns.Clear()
            For Each p As PropertyDescriptor In m_Props
                Dim c = Columns.AddField(p.Name)
                c.Caption = p.DisplayName
                c.Visible = True
            Next
            EndUpdate()
        End Sub

        Public Sub PopulateColumns(source As Object)
            DataSource = source
            PopulateColumns()
        End Sub

        Friend Function ColumnType(c As GridColumn) As Type
            Select Case c.UnboundType
                Case UnboundColumnType.Boolean : Return GetType(Boolean)
                Case UnboundColumnType.DateTime : Return GetType(DateTime)
                Case UnboundColumnType.Decimal : Return GetType(Decimal)
                Case UnboundColumnType.Integer : Return GetType(Integer)
                Case UnboundColumnType.String : Return GetType(String)
                Case UnboundColumnType.Object : Return GetType(Object)
            End Select
            Dim p = m_Props?.Find(c.FieldName, True)
            Return If(p Is Nothing, GetType(Object), If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType))
        End Function

        ''' <summary>Value of a field for a list row, asking CustomUnboundColumnData for unbound columns.</summary>
        Private Function ListValue(listIndex As Integer, c As GridColumn, fieldName As String) As Object
            If m_Source Is Nothing OrElse listIndex < 0 OrElse listIndex >= m_Source.Count Then Return Nothing
            Dim row = m_Source(listIndex)
            If c IsNot Nothing AndAlso c.UnboundType <> UnboundColumnType.Bound Then
                If Not String.IsNullOrEmpty(c.UnboundExpression) Then
                    Return CriteriaOperator.Evaluate(CriteriaOperator.Parse(c.UnboundExpression), Function(n) ListValue(listIndex, Columns.ColumnByFieldName(n), n))
                End If
                Dim e As New CustomColumnDataEventArgs(c, listIndex, Nothing, True, row)
                RaiseEvent CustomUnboundColumnData(Me, e)
                Return e.Value
            End If
            Dim p = m_Props?.Find(fieldName, True)
            If p Is Nothing Then Return Nothing
            Dim v = p.GetValue(row)
            Return If(Convert.IsDBNull(v), Nothing, v)
        End Function

        ''' <summary>Rebuilds the row list: filter, then sort.</summary>
        Public Overrides Sub RefreshData()
            If IsLocked Then Return
            Dim rows As New List(Of Integer)
            If m_Source IsNot Nothing Then
                Dim filter = If(m_FilterEnabled, m_Filter, Nothing)
                For i = 0 To m_Source.Count - 1
                    Dim idx = i
                    Dim fit = filter Is Nothing OrElse CriteriaOperator.Fit(filter, Function(n) ListValue(idx, Columns.ColumnByFieldName(n), n))
                    Dim args As New RowFilterEventArgs(i, fit)
                    RaiseEvent CustomRowFilter(Me, args)
                    If args.Handled Then fit = args.Visible
                    If fit Then rows.Add(i)
                Next
                Dim sorts = SortInfo.Cast(Of GridColumnSortInfo)().ToList()
                If sorts.Count > 0 Then
                    Dim cmp As Comparison(Of Integer) = Function(a, b)
                                                            For Each s In sorts
                                                                Dim r = CompareRows(s.Column, a, b)
                                                                If r <> 0 Then Return If(s.SortOrder = ColumnSortOrder.Descending, -r, r)
                                                            Next
                                                            Return a.CompareTo(b)
                                                        End Function
                    rows.Sort(cmp)
                End If
            End If
            Dim focusedList = If(IsValidRowHandle(m_Focused), m_Rows(m_Focused), -1)
            Dim oldCount = m_Rows.Count
            m_Rows = rows
            Dim newFocus = If(focusedList >= 0, rows.IndexOf(focusedList), -1)
            If newFocus < 0 AndAlso rows.Count > 0 Then newFocus = Math.Min(Math.Max(m_Focused, 0), rows.Count - 1)
            FillTable()
            SetFocus(If(newFocus < 0, GridControl.InvalidRowHandle, newFocus), True)
            If oldCount <> rows.Count Then RaiseEvent RowCountChanged(Me, EventArgs.Empty)
        End Sub

        Private Function CompareRows(c As GridColumn, a As Integer, b As Integer) As Integer
            Dim va = ListValue(a, c, c.FieldName), vb = ListValue(b, c, c.FieldName)
            If c.SortMode = ColumnSortMode.Custom Then
                Dim e As New CustomColumnSortEventArgs(c, va, vb, a, b) With {.RowObject1 = m_Source(a), .RowObject2 = m_Source(b)}
                RaiseEvent CustomColumnSort(Me, e)
                If e.Handled Then Return e.Result
            End If
            If va Is Nothing Then Return If(vb Is Nothing, 0, -1)
            If vb Is Nothing Then Return 1
            If c.SortMode = ColumnSortMode.DisplayText Then Return String.Compare(c.DisplayFormat.GetDisplayText(va), c.DisplayFormat.GetDisplayText(vb), StringComparison.CurrentCulture)
            Return CriteriaOperator.Compare(va, vb)
        End Function

        Friend Sub SortChanged()
            For Each c As GridColumn In Columns
                Dim s = SortInfo(c)
                c.SortIndex = If(s Is Nothing, -1, SortInfo.Cast(Of GridColumnSortInfo)().ToList().IndexOf(s))
            Next
            RefreshData()
            RaiseEvent EndSorting(Me, EventArgs.Empty)
        End Sub

        Public Sub ClearSorting()
            SortInfo.Clear()
        End Sub

        Public Property ActiveFilterCriteria As CriteriaOperator
            Get
                Return m_Filter
            End Get
            Set(value As CriteriaOperator)
                m_Filter = value
                RefreshData()
                RaiseEvent ColumnFilterChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ActiveFilterString As String
            Get
                Return If(m_Filter Is Nothing, "", m_Filter.ToString())
            End Get
            Set(value As String)
                ActiveFilterCriteria = CriteriaOperator.Parse(value)
            End Set
        End Property

        Public Property ActiveFilterEnabled As Boolean
            Get
                Return m_FilterEnabled
            End Get
            Set(value As Boolean)
                m_FilterEnabled = value
                RefreshData()
            End Set
        End Property

        Public ReadOnly Property ActiveFilter As ColumnView
            Get
                Return Me
            End Get
        End Property

        Public Sub ClearColumnsFilter()
            ActiveFilterCriteria = Nothing
        End Sub

        ' ---- rows ----

        Public ReadOnly Property RowCount As Integer
            Get
                Return m_Rows.Count
            End Get
        End Property

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return m_Rows.Count
            End Get
        End Property

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < m_Rows.Count
        End Function

        Public Function IsDataRow(rowHandle As Integer) As Boolean
            Return IsValidRowHandle(rowHandle)
        End Function

        ''' <summary>
        ''' Always False, because rows are never grouped here and so no group row handles exist; in
        ''' DevExpress, grouping by a column creates group rows with negative handles, and for those
        ''' this returns True.
        ''' </summary>
        Public Function IsGroupRow(rowHandle As Integer) As Boolean
            Return False
        End Function

        Public Function IsNewItemRow(rowHandle As Integer) As Boolean
            Return rowHandle = GridControl.NewItemRowHandle
        End Function

        Public Function IsFirstRow() As Boolean
            Return m_Focused = 0
        End Function

        Public Function IsLastVisibleRow() As Boolean
            Return m_Focused = m_Rows.Count - 1
        End Function

        Public Function GetDataSourceRowIndex(rowHandle As Integer) As Integer
            Return If(IsValidRowHandle(rowHandle), m_Rows(rowHandle), -1)
        End Function

        Public Function GetRowHandle(dataSourceIndex As Integer) As Integer
            Dim i = m_Rows.IndexOf(dataSourceIndex)
            Return If(i < 0, GridControl.InvalidRowHandle, i)
        End Function

        Public Function GetVisibleIndex(rowHandle As Integer) As Integer
            Return If(IsValidRowHandle(rowHandle), rowHandle, -1)
        End Function

        Public Function GetVisibleRowHandle(visibleIndex As Integer) As Integer
            Return If(IsValidRowHandle(visibleIndex), visibleIndex, GridControl.InvalidRowHandle)
        End Function

        Public Function GetRow(rowHandle As Integer) As Object
            Return If(IsValidRowHandle(rowHandle) AndAlso m_Source IsNot Nothing, m_Source(m_Rows(rowHandle)), Nothing)
        End Function

        ''' <summary>The handle of a data source row (a list item or its DataRow).</summary>
        Public Function FindRow(row As Object) As Integer
            If m_Source Is Nothing OrElse row Is Nothing Then Return GridControl.InvalidRowHandle
            For h = 0 To m_Rows.Count - 1
                Dim item = m_Source(m_Rows(h))
                If item Is row OrElse Equals(item, row) OrElse (TypeOf item Is DataRowView AndAlso DirectCast(item, DataRowView).Row Is row) Then Return h
            Next
            Return GridControl.InvalidRowHandle
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Dim r = GetRow(rowHandle)
            If TypeOf r Is DataRowView Then Return DirectCast(r, DataRowView).Row
            Return TryCast(r, DataRow)
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(m_Focused)
        End Function

        Public Function GetFocusedDataRow() As DataRow
            Return GetDataRow(m_Focused)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            If column Is Nothing OrElse Not IsValidRowHandle(rowHandle) Then Return Nothing
            Return ListValue(m_Rows(rowHandle), column, column.FieldName)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            If Not IsValidRowHandle(rowHandle) Then Return Nothing
            Return ListValue(m_Rows(rowHandle), Columns.ColumnByFieldName(fieldName), fieldName)
        End Function

        Public Function GetListSourceRowCellValue(listSourceRowIndex As Integer, fieldName As String) As Object
            Return ListValue(listSourceRowIndex, Columns.ColumnByFieldName(fieldName), fieldName)
        End Function

        Public Function GetFocusedRowCellValue(column As GridColumn) As Object
            Return GetRowCellValue(m_Focused, column)
        End Function

        Public Function GetFocusedRowCellValue(fieldName As String) As Object
            Return GetRowCellValue(m_Focused, fieldName)
        End Function

        ''' <summary>The text a cell shows: its editor's or format's text, then CustomColumnDisplayText.</summary>
        Public Function GetRowCellDisplayText(rowHandle As Integer, column As GridColumn) As String
            Dim v = GetRowCellValue(rowHandle, column)
            Dim text As String
            If column.ColumnEdit IsNot Nothing Then
                text = column.ColumnEdit.GetDisplayText(column.DisplayFormat, v)
            Else
                text = column.DisplayFormat.GetDisplayText(v)
            End If
            Dim e As New CustomColumnDisplayTextEventArgs(column, v, text, rowHandle, If(IsValidRowHandle(rowHandle), m_Rows(rowHandle), -1))
            RaiseEvent CustomColumnDisplayText(Me, e)
            Return e.DisplayText
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, fieldName As String) As String
            Return GetRowCellDisplayText(rowHandle, Columns.ColumnByFieldName(fieldName))
        End Function

        Public Function GetFocusedDisplayText() As String
            Return If(m_FocusedColumn Is Nothing, "", GetRowCellDisplayText(m_Focused, m_FocusedColumn))
        End Function

        Public ReadOnly Property FocusedValue As Object
            Get
                Return GetRowCellValue(m_Focused, m_FocusedColumn)
            End Get
        End Property

        ''' <summary>Writes a cell to the data source (or CustomUnboundColumnData) and raises CellValueChanged.</summary>
        Public Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object)
            If column Is Nothing OrElse Not IsValidRowHandle(rowHandle) Then Return
            Dim listIndex = m_Rows(rowHandle)
            Dim row = m_Source(listIndex)
            ' CellValueChanging is raised here for values set in code as well; DevExpress raises
            ' it only while the user edits in a cell's editor, and from SetRowCellValue it raises
            ' only CellValueChanged.
            RaiseEvent CellValueChanging(Me, New CellValueChangedEventArgs(rowHandle, column, value))
            If column.UnboundType <> UnboundColumnType.Bound Then
                RaiseEvent CustomUnboundColumnData(Me, New CustomColumnDataEventArgs(column, listIndex, value, False, row))
            Else
                Dim p = m_Props?.Find(column.FieldName, True)
                If p Is Nothing Then Return
                Dim t = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                Dim v = value
                If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "" AndAlso t IsNot GetType(String)) Then
                    v = If(TypeOf row Is DataRowView, DBNull.Value, Nothing)
                ElseIf Not t.IsInstanceOfType(v) AndAlso t IsNot GetType(Object) Then
                    v = DevExpress.Data.Helpers.FilterHelperBase.CorrectFilterValueType(t, v)
                End If
                p.SetValue(row, v)
                Dim drv = TryCast(row, DataRowView)
                If drv IsNot Nothing AndAlso drv.IsEdit Then drv.EndEdit()
            End If
            Table?.InvalidateRow(rowHandle)
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(rowHandle, column, value))
        End Sub

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            SetRowCellValue(rowHandle, Columns.ColumnByFieldName(fieldName), value)
        End Sub

        Public Sub SetFocusedRowCellValue(column As GridColumn, value As Object)
            SetRowCellValue(m_Focused, column, value)
        End Sub

        Public Sub SetFocusedRowCellValue(fieldName As String, value As Object)
            SetRowCellValue(m_Focused, fieldName, value)
        End Sub

        Public Sub SetFocusedValue(value As Object)
            SetRowCellValue(m_Focused, m_FocusedColumn, value)
        End Sub

        Public Function LocateByValue(fieldName As String, value As Object) As Integer
            For h = 0 To m_Rows.Count - 1
                If Equals(GetRowCellValue(h, fieldName), value) Then Return h
            Next
            Return GridControl.InvalidRowHandle
        End Function

        Public Function LocateByValue(startRowHandle As Integer, column As GridColumn, value As Object) As Integer
            For h = Math.Max(0, startRowHandle) To m_Rows.Count - 1
                If Equals(GetRowCellValue(h, column), value) Then Return h
            Next
            Return GridControl.InvalidRowHandle
        End Function

        ''' <summary>
        ''' Only IBindingList sources get a row. The new item is added to the list and, for a
        ''' DataRowView, ended at once, so it is already a committed data row, focused by its
        ''' ordinary handle; in DevExpress AddNewRow focuses the new item row
        ''' (GridControl.NewItemRowHandle), and the row is committed only when it is updated or
        ''' left.
        ''' </summary>
        Public Sub AddNewRow()
            Dim b = TryCast(m_Source, IBindingList)
            If b Is Nothing Then Return
            Dim item = b.AddNew()
            Dim drv = TryCast(item, DataRowView)
            If drv IsNot Nothing Then drv.EndEdit()
            RefreshData()
            Dim h = GetRowHandle(m_Source.IndexOf(item))
            FocusedRowHandle = h
            RaiseEvent InitNewRow(Me, New DevExpress.XtraGrid.Views.Grid.InitNewRowEventArgs(h))
        End Sub

        Public Sub DeleteRow(rowHandle As Integer)
            If Not IsValidRowHandle(rowHandle) Then Return
            Dim row = m_Source(m_Rows(rowHandle))
            Dim drv = TryCast(row, DataRowView)
            If drv IsNot Nothing Then drv.Delete() Else m_Source.Remove(row)
            RefreshData()
        End Sub

        Public Sub DeleteSelectedRows()
            For Each h In GetSelectedRows().OrderByDescending(Function(x) x)
                DeleteRow(h)
            Next
        End Sub

        Public Sub RefreshRow(rowHandle As Integer)
            If IsValidRowHandle(rowHandle) Then Table?.InvalidateRow(rowHandle)
        End Sub

        ' ---- focus ----

        Public Property FocusedRowHandle As Integer
            Get
                Return m_Focused
            End Get
            Set(value As Integer)
                SetFocus(value, False)
            End Set
        End Property

        Friend Sub RestoreFocus()
            SetFocus(m_Focused, True)
        End Sub

        Private Sub SetFocus(value As Integer, force As Boolean)
            If value = m_Focused AndAlso Not force Then Return
            If value <> m_Focused Then
                Dim allow As New RowAllowEventArgs(m_Focused, True)
                If Not force Then RaiseEvent BeforeLeaveRow(Me, allow)
                If Not allow.Allow Then Return
            End If
            Dim prev = m_Focused
            m_Focused = value
            Dim t = Table
            If t IsNot Nothing AndAlso Not m_Filling AndAlso IsValidRowHandle(value) AndAlso t.Columns.Count > 0 Then
                m_Filling = True
                Try
                    Dim col = TableColumn(m_FocusedColumn)
                    If col < 0 Then col = t.FirstDisplayedScrollingColumnIndex
                    If col >= 0 AndAlso (t.CurrentCell Is Nothing OrElse t.CurrentCell.RowIndex <> value) Then t.CurrentCell = t(col, value)
                Catch ex As InvalidOperationException
                Finally
                    m_Filling = False
                End Try
            End If
            If prev <> value Then RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, value))
        End Sub

        Public Property FocusedColumn As GridColumn
            Get
                Return m_FocusedColumn
            End Get
            Set(value As GridColumn)
                If value Is m_FocusedColumn Then Return
                Dim prev = m_FocusedColumn
                m_FocusedColumn = value
                Dim t = Table, c = TableColumn(value)
                If t IsNot Nothing AndAlso Not m_Filling AndAlso c >= 0 AndAlso IsValidRowHandle(m_Focused) Then
                    m_Filling = True
                    Try
                        t.CurrentCell = t(c, m_Focused)
                    Catch ex As InvalidOperationException
                    Finally
                        m_Filling = False
                    End Try
                End If
                RaiseEvent FocusedColumnChanged(Me, New FocusedColumnChangedEventArgs(prev, value))
            End Set
        End Property

        Public Sub MoveFirst()
            FocusedRowHandle = If(m_Rows.Count > 0, 0, GridControl.InvalidRowHandle)
        End Sub

        Public Sub MoveLast()
            FocusedRowHandle = m_Rows.Count - 1
        End Sub

        Public Sub MoveNext()
            If m_Focused < m_Rows.Count - 1 Then FocusedRowHandle = m_Focused + 1
        End Sub

        Public Sub MovePrev()
            If m_Focused > 0 Then FocusedRowHandle = m_Focused - 1
        End Sub

        Public Property TopRowIndex As Integer
            Get
                Dim t = Table
                Return If(t Is Nothing OrElse t.RowCount = 0, 0, Math.Max(0, t.FirstDisplayedScrollingRowIndex))
            End Get
            Set(value As Integer)
                Dim t = Table
                If t IsNot Nothing AndAlso value >= 0 AndAlso value < t.RowCount Then t.FirstDisplayedScrollingRowIndex = value
                RaiseEvent TopRowChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub MakeRowVisible(rowHandle As Integer)
            Dim t = Table
            If t Is Nothing OrElse Not IsValidRowHandle(rowHandle) Then Return
            If rowHandle < t.FirstDisplayedScrollingRowIndex OrElse rowHandle >= t.FirstDisplayedScrollingRowIndex + t.DisplayedRowCount(False) Then t.FirstDisplayedScrollingRowIndex = rowHandle
        End Sub

        ''' <summary>
        ''' The invalidate argument is ignored; in DevExpress, passing True also redraws the view.
        ''' </summary>
        Public Sub MakeRowVisible(rowHandle As Integer, invalidate As Boolean)
            MakeRowVisible(rowHandle)
        End Sub

        Public Sub MakeColumnVisible(column As GridColumn)
            Dim t = Table, c = TableColumn(column)
            If t IsNot Nothing AndAlso c >= 0 AndAlso t.Columns(c).Visible Then t.FirstDisplayedScrollingColumnIndex = c
        End Sub

        ' ---- selection ----

        Public Overridable Function GetSelectedRows() As Integer()
            Dim t = Table
            If t Is Nothing Then Return If(IsValidRowHandle(m_Focused), New Integer() {m_Focused}, New Integer() {})
            Dim rows = t.SelectedCells.Cast(Of DataGridViewCell)().Select(Function(c) c.RowIndex).Union(t.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index))
            Return rows.Distinct().OrderBy(Function(r) r).ToArray()
        End Function

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property

        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Return GetSelectedRows().Contains(rowHandle)
        End Function

        Public Function GetSelectedCells(rowHandle As Integer) As GridColumn()
            Dim t = Table
            If t Is Nothing Then Return If(rowHandle = m_Focused AndAlso m_FocusedColumn IsNot Nothing, New GridColumn() {m_FocusedColumn}, New GridColumn() {})
            Return t.SelectedCells.Cast(Of DataGridViewCell)().Where(Function(c) c.RowIndex = rowHandle).OrderBy(Function(c) t.Columns(c.ColumnIndex).DisplayIndex).Select(Function(c) DirectCast(t.Columns(c.ColumnIndex).Tag, GridColumn)).ToArray()
        End Function

        Public Sub SelectRow(rowHandle As Integer)
            Dim t = Table
            If t Is Nothing OrElse Not IsValidRowHandle(rowHandle) Then Return
            For Each c As DataGridViewCell In t.Rows(rowHandle).Cells
                c.Selected = True
            Next
        End Sub

        Public Sub SelectRows(startRowHandle As Integer, endRowHandle As Integer)
            For h = Math.Min(startRowHandle, endRowHandle) To Math.Max(startRowHandle, endRowHandle)
                SelectRow(h)
            Next
        End Sub

        Public Sub UnselectRow(rowHandle As Integer)
            Dim t = Table
            If t Is Nothing OrElse Not IsValidRowHandle(rowHandle) Then Return
            For Each c As DataGridViewCell In t.Rows(rowHandle).Cells
                c.Selected = False
            Next
        End Sub

        Public Sub SelectCell(rowHandle As Integer, column As GridColumn)
            Dim t = Table, c = TableColumn(column)
            If t IsNot Nothing AndAlso c >= 0 AndAlso IsValidRowHandle(rowHandle) Then t(c, rowHandle).Selected = True
        End Sub

        Public Sub UnselectCell(rowHandle As Integer, column As GridColumn)
            Dim t = Table, c = TableColumn(column)
            If t IsNot Nothing AndAlso c >= 0 AndAlso IsValidRowHandle(rowHandle) Then t(c, rowHandle).Selected = False
        End Sub

        Public Sub ClearSelection()
            Table?.ClearSelection()
        End Sub

        Public Sub SelectAll()
            Table?.SelectAll()
        End Sub

        Friend Sub RaiseSelectionChanged()
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs())
        End Sub

        ' ---- editing ----

        Public ReadOnly Property ActiveEditor As DevExpress.XtraEditors.BaseEdit
            Get
                Return m_Editor
            End Get
        End Property

        Public ReadOnly Property EditingValue As Object
            Get
                Dim t = Table
                If t IsNot Nothing AndAlso t.IsCurrentCellInEditMode Then Return t.EditingControl?.Text
                Return FocusedValue
            End Get
        End Property

        Public Overridable Sub ShowEditor()
            If Table IsNot Nothing Then
                Table.BeginEdit(True)
                Return
            End If
            Dim e As New CancelEventArgs()
            RaiseEvent ShowingEditor(Me, e)
            If e.Cancel Then Return
            m_Editor = If(m_FocusedColumn Is Nothing, Nothing, m_FocusedColumn.RealColumnEdit.CreateEditor())
            If m_Editor IsNot Nothing Then m_Editor.EditValue = FocusedValue
            RaiseEvent ShownEditor(Me, EventArgs.Empty)
        End Sub

        Public Overridable Sub HideEditor()
            Table?.CancelEdit()
            Table?.EndEdit()
            If m_Editor IsNot Nothing Then
                m_Editor = Nothing
                RaiseEvent HiddenEditor(Me, EventArgs.Empty)
            End If
        End Sub

        Public Overrides Sub CloseEditor()
            PostEditor()
            HideEditor()
        End Sub

        ''' <summary>Writes the edited value: typing goes through the table; a value set on ActiveEditor by code is written here.</summary>
        Public Function PostEditor() As Boolean
            Dim t = Table
            Dim ed = m_Editor, typed = m_EditorTyped
            If t IsNot Nothing AndAlso t.IsCurrentCellInEditMode Then t.EndEdit()
            If ed IsNot Nothing AndAlso Not typed AndAlso Not Equals(ed.EditValue, FocusedValue) Then SetFocusedValue(ed.EditValue)
            ' Always True, and ValidateEditor passes that on; in DevExpress both return False when
            ' the editor's value fails validation.
            Return True
        End Function

        ''' <summary>Validates the focused row (ValidateRow) and commits it to the data source.</summary>
        Public Overridable Function UpdateCurrentRow() As Boolean
            PostEditor()
            If Not IsValidRowHandle(m_Focused) Then Return True
            Dim e As New ValidateRowEventArgs(m_Focused, GetRow(m_Focused))
            RaiseEvent ValidateRow(Me, e)
            If Not e.Valid Then
                Dim x As New InvalidRowExceptionEventArgs(e.ErrorText, m_Focused)
                RaiseEvent InvalidRowException(Me, x)
                ' Only DisplayError does anything: it shows a plain message box with the error
                ' text and without WindowCaption as its caption; ThrowException throws nothing
                ' here, whereas DevExpress throws in that mode.
                If x.ExceptionMode = ExceptionMode.DisplayError Then MessageBox.Show(e.ErrorText)
                Return False
            End If
            Dim drv = TryCast(GetRow(m_Focused), DataRowView)
            If drv IsNot Nothing AndAlso drv.IsEdit Then drv.EndEdit()
            Return True
        End Function

        Public Sub CancelUpdateCurrentRow()
            Table?.CancelEdit()
            Dim drv = TryCast(GetRow(m_Focused), DataRowView)
            If drv IsNot Nothing AndAlso drv.IsEdit Then drv.CancelEdit()
        End Sub

        Public Function ValidateEditor() As Boolean
            Return PostEditor()
        End Function

        Public Sub SetColumnError(column As GridColumn, errorText As String)
            If column Is Nothing Then Return
            If String.IsNullOrEmpty(errorText) Then m_ColumnErrors.Remove(column) Else m_ColumnErrors(column) = errorText
            Dim t = Table, c = TableColumn(column)
            If t IsNot Nothing AndAlso c >= 0 AndAlso IsValidRowHandle(m_Focused) Then t(c, m_Focused).ErrorText = errorText
        End Sub

        Public Function GetColumnError(column As GridColumn) As String
            Dim s As String = Nothing
            Return If(column IsNot Nothing AndAlso m_ColumnErrors.TryGetValue(column, s), s, "")
        End Function

        Public ReadOnly Property HasColumnErrors As Boolean
            Get
                Return m_ColumnErrors.Count > 0
            End Get
        End Property

        Public Sub ClearColumnErrors()
            m_ColumnErrors.Clear()
        End Sub

        ' ---- columns in the table ----

        Public Overridable ReadOnly Property VisibleColumns As List(Of GridColumn)
            Get
                Return Columns.Cast(Of GridColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            End Get
        End Property

        Public Function GetVisibleColumn(visibleIndex As Integer) As GridColumn
            Dim v = VisibleColumns
            Return If(visibleIndex >= 0 AndAlso visibleIndex < v.Count, v(visibleIndex), Nothing)
        End Function

        Friend Sub ColumnsChanged()
            If Not m_Filling Then FillTable()
        End Sub

        Public Overrides Sub LayoutChanged()
            If Not m_Filling Then FillTable()
            MyBase.LayoutChanged()
        End Sub

        Friend Function TableColumn(c As GridColumn) As Integer
            Dim t = Table
            If t Is Nothing OrElse c Is Nothing Then Return -1
            For i = 0 To t.Columns.Count - 1
                If t.Columns(i).Tag Is c Then Return i
            Next
            Return -1
        End Function

        ''' <summary>Builds the table's columns from the visible columns and sets its row count.</summary>
        Friend Sub FillTable()
            Dim t = Table
            If t Is Nothing OrElse IsLocked Then Return
            m_Filling = True
            Try
                Dim cols = VisibleColumns
                Dim same = t.Columns.Count = cols.Count AndAlso Enumerable.Range(0, cols.Count).All(Function(i) t.Columns(i).Tag Is cols(i) AndAlso t.Columns(i).GetType() Is TableColumnType(cols(i)))
                If Not same Then
                    t.RowCount = 0
                    t.Columns.Clear()
                    For Each c In cols
                        Dim tc = DirectCast(Activator.CreateInstance(TableColumnType(c)), DataGridViewColumn)
                        Dim list = TryCast(tc, DataGridViewComboBoxColumn)
                        If list IsNot Nothing Then
                            list.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                            list.FlatStyle = FlatStyle.Flat
                        End If
                        tc.Tag = c
                        tc.SortMode = DataGridViewColumnSortMode.Programmatic
                        t.Columns.Add(tc)
                    Next
                End If
                For i = 0 To cols.Count - 1
                    Dim c = cols(i), tc = t.Columns(i)
                    tc.HeaderText = c.GetCaption()
                    tc.Name = If(c.Name = "", c.FieldName, c.Name)
                    tc.Width = Math.Max(c.Width, 5)
                    tc.ReadOnly = Not Editable OrElse Not c.OptionsColumn.AllowEdit OrElse c.OptionsColumn.ReadOnly
                    tc.Resizable = If(c.OptionsColumn.AllowSize, DataGridViewTriState.True, DataGridViewTriState.False)
                    tc.DefaultCellStyle.Alignment = Align(c.AppearanceCell.TextOptions.HAlignment)
                    tc.HeaderCell.Style.Alignment = Align(c.AppearanceHeader.TextOptions.HAlignment)
                    Dim s = SortInfo(c)
                    tc.HeaderCell.SortGlyphDirection = If(s Is Nothing, SortOrder.None, If(s.SortOrder = ColumnSortOrder.Descending, SortOrder.Descending, SortOrder.Ascending))
                Next
                ApplyOptions(t)
                ' a table without columns holds no rows
                Dim n = If(t.Columns.Count = 0, 0, m_Rows.Count)
                If t.RowCount <> n Then t.RowCount = n
                t.Invalidate()
            Finally
                m_Filling = False
            End Try
        End Sub

        ''' <summary>Check boxes for check editors and Boolean fields, lists for lookups and combo boxes, text otherwise.</summary>
        Private Function TableColumnType(c As GridColumn) As Type
            If TypeOf c.ColumnEdit Is RepositoryItemCheckEdit OrElse (c.ColumnEdit Is Nothing AndAlso ColumnType(c) Is GetType(Boolean)) Then Return GetType(DataGridViewCheckBoxColumn)
            If TypeOf c.ColumnEdit Is RepositoryItemLookUpEditBase OrElse TypeOf c.ColumnEdit Is RepositoryItemComboBox Then Return GetType(DataGridViewComboBoxColumn)
            Return GetType(DataGridViewTextBoxColumn)
        End Function

        Friend Shared Function Align(h As HorzAlignment) As DataGridViewContentAlignment
            Select Case h
                Case HorzAlignment.Far : Return DataGridViewContentAlignment.MiddleRight
                Case HorzAlignment.Center : Return DataGridViewContentAlignment.MiddleCenter
                Case Else : Return DataGridViewContentAlignment.MiddleLeft
            End Select
        End Function

        Protected Overridable ReadOnly Property Editable As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overridable Sub ApplyOptions(t As DataGridView)
        End Sub

        Friend Overrides Sub Attach()
            MyBase.Attach()
            Dim t = GridControl.Table
            AddHandler t.CellValueNeeded, AddressOf OnCellValueNeeded
            AddHandler t.CellValuePushed, AddressOf OnCellValuePushed
            AddHandler t.CellFormatting, AddressOf OnCellFormatting
            AddHandler t.CurrentCellChanged, AddressOf OnCurrentCellChanged
            AddHandler t.SelectionChanged, AddressOf OnTableSelectionChanged
            AddHandler t.ColumnHeaderMouseClick, AddressOf OnHeaderClick
            AddHandler t.ColumnWidthChanged, AddressOf OnColumnWidthChanged
            AddHandler t.ColumnDisplayIndexChanged, AddressOf OnColumnDisplayIndexChanged
            AddHandler t.CellBeginEdit, AddressOf OnCellBeginEdit
            AddHandler t.DataError, AddressOf OnDataError
            AddHandler t.CellDoubleClick, AddressOf OnCellDoubleClick
            AddHandler t.CellEndEdit, AddressOf OnCellEndEdit
            AddHandler t.CellContentClick, AddressOf OnCellContentClick
            AddHandler t.EditingControlShowing, AddressOf OnEditingControlShowing
            AddHandler t.CellPainting, AddressOf OnCellPainting
            AddHandler t.RowPostPaint, AddressOf OnRowPostPaint
            OnDataSourceChanged()
        End Sub

        Friend Overrides Sub Detach()
            MyBase.Detach()
            Dim t = GridControl.Table
            RemoveHandler t.CellValueNeeded, AddressOf OnCellValueNeeded
            RemoveHandler t.CellValuePushed, AddressOf OnCellValuePushed
            RemoveHandler t.CellFormatting, AddressOf OnCellFormatting
            RemoveHandler t.CurrentCellChanged, AddressOf OnCurrentCellChanged
            RemoveHandler t.SelectionChanged, AddressOf OnTableSelectionChanged
            RemoveHandler t.ColumnHeaderMouseClick, AddressOf OnHeaderClick
            RemoveHandler t.ColumnWidthChanged, AddressOf OnColumnWidthChanged
            RemoveHandler t.ColumnDisplayIndexChanged, AddressOf OnColumnDisplayIndexChanged
            RemoveHandler t.CellBeginEdit, AddressOf OnCellBeginEdit
            RemoveHandler t.DataError, AddressOf OnDataError
            RemoveHandler t.CellDoubleClick, AddressOf OnCellDoubleClick
            RemoveHandler t.CellEndEdit, AddressOf OnCellEndEdit
            RemoveHandler t.CellContentClick, AddressOf OnCellContentClick
            RemoveHandler t.EditingControlShowing, AddressOf OnEditingControlShowing
            RemoveHandler t.CellPainting, AddressOf OnCellPainting
            RemoveHandler t.RowPostPaint, AddressOf OnRowPostPaint
            t.RowCount = 0
            t.Columns.Clear()
        End Sub

        Private Function ColumnAt(index As Integer) As GridColumn
            Return If(index >= 0 AndAlso index < Table.Columns.Count, TryCast(Table.Columns(index).Tag, GridColumn), Nothing)
        End Function

        Private Sub OnCellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing OrElse Not IsValidRowHandle(e.RowIndex) Then Return
            If TypeOf Table.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                Dim v = GetRowCellValue(e.RowIndex, c)
                Dim ce = TryCast(c.ColumnEdit, RepositoryItemCheckEdit)
                e.Value = If(ce IsNot Nothing, ce.IsChecked(v), v IsNot Nothing AndAlso CBool(v))
            Else
                e.Value = GetRowCellDisplayText(e.RowIndex, c)
            End If
        End Sub

        Private Sub OnCellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing Then Return
            Dim v = e.Value
            Dim ce = TryCast(c.ColumnEdit, RepositoryItemCheckEdit)
            If ce IsNot Nothing AndAlso TypeOf v Is Boolean Then v = If(CBool(v), ce.ValueChecked, ce.ValueUnchecked)
            Dim lookup = TryCast(c.ColumnEdit, RepositoryItemLookUpEditBase)
            If lookup IsNot Nothing AndAlso TypeOf v Is String Then v = If(lookup.GetKeyValueByDisplayText(CStr(v)), v)
            Dim combo = TryCast(c.ColumnEdit, RepositoryItemImageComboBox)
            If combo IsNot Nothing AndAlso TypeOf v Is String Then
                For Each item In combo.Items
                    Dim ic = TryCast(item, DevExpress.XtraEditors.Controls.ImageComboBoxItem)
                    If ic IsNot Nothing AndAlso ic.Description = CStr(v) Then v = ic.Value
                Next
            End If
            Dim current = GetRowCellValue(e.RowIndex, c)
            If Equals(current, v) OrElse (current IsNot Nothing AndAlso v IsNot Nothing AndAlso Convert.ToString(current) = Convert.ToString(v)) Then Return
            If current Is Nothing AndAlso (v Is Nothing OrElse Convert.ToString(v) = "") Then Return
            SetRowCellValue(e.RowIndex, c, v)
        End Sub

        Friend Overridable Sub OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            Dim list = TryCast(DirectCast(sender, DataGridView).Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            If list IsNot Nothing AndAlso e.Value IsNot Nothing AndAlso Not list.Items.Contains(e.Value) Then list.Items.Add(e.Value)
            ' EvenRow is applied whenever its BackColor is set, without the
            ' OptionsView.EnableAppearanceEvenRow switch that DevExpress requires, and OddRow is
            ' never read here.
            If e.RowIndex Mod 2 = 1 AndAlso Not Appearance.EvenRow.BackColor.IsEmpty Then e.CellStyle.BackColor = Appearance.EvenRow.BackColor
            If Not Appearance.Row.BackColor.IsEmpty AndAlso e.RowIndex Mod 2 = 0 Then e.CellStyle.BackColor = Appearance.Row.BackColor
            Dim c = ColumnAt(e.ColumnIndex)
            If c IsNot Nothing AndAlso c.AppearanceCell.Options.UseForeColor Then e.CellStyle.ForeColor = c.AppearanceCell.ForeColor
        End Sub

        Friend Overridable Sub OnCellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        End Sub

        Friend Overridable Sub OnRowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs)
        End Sub

        Private Sub OnCurrentCellChanged(sender As Object, e As EventArgs)
            If m_Filling OrElse GridControl.Table.Rebinding Then Return
            Dim cell = Table.CurrentCell
            If cell Is Nothing Then Return
            m_Filling = True
            Try
                FocusedColumn = ColumnAt(cell.ColumnIndex)
            Finally
                m_Filling = False
            End Try
            If cell.RowIndex <> m_Focused Then
                Dim prev = m_Focused
                m_Focused = cell.RowIndex
                RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, m_Focused))
            End If
        End Sub

        Private Sub OnTableSelectionChanged(sender As Object, e As EventArgs)
            If Not m_Filling Then RaiseSelectionChanged()
        End Sub

        Private Sub OnHeaderClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            ' Only the column's own AllowSort is checked; the view's
            ' OptionsCustomization.AllowSort is not consulted, whereas in DevExpress setting it to
            ' False stops header clicks from sorting.
            If c Is Nothing OrElse e.Button <> MouseButtons.Left OrElse c.OptionsColumn.AllowSort = DefaultBoolean.False Then Return
            c.SortOrder = If(c.SortOrder = ColumnSortOrder.Ascending, ColumnSortOrder.Descending, ColumnSortOrder.Ascending)
        End Sub

        Private Sub OnColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs)
            Dim c = TryCast(e.Column.Tag, GridColumn)
            If c Is Nothing OrElse m_Filling Then Return
            m_Filling = True
            c.Width = e.Column.Width
            m_Filling = False
            RaiseEvent ColumnWidthChanged(Me, New ColumnEventArgs(c))
        End Sub

        Private Sub OnColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs)
            If m_Filling Then Return
            m_Filling = True
            For Each tc As DataGridViewColumn In Table.Columns
                Dim c = TryCast(tc.Tag, GridColumn)
                If c IsNot Nothing Then c.VisibleIndex = tc.DisplayIndex
            Next
            m_Filling = False
            RaiseEvent ColumnPositionChanged(If(e.Column.Tag, Me), EventArgs.Empty)
        End Sub

        ''' <summary>Editing a cell: ShowingEditor may cancel; the column's editor becomes ActiveEditor and follows the typing.</summary>
        Private Sub OnCellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            Dim c As New CancelEventArgs()
            RaiseEvent ShowingEditor(Me, c)
            e.Cancel = c.Cancel
            If e.Cancel Then Return
            Dim col = ColumnAt(e.ColumnIndex)
            Dim combo = TryCast(Table.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            If combo IsNot Nothing Then FillChoices(combo, col, e.RowIndex)
            m_Editor = If(col Is Nothing, Nothing, col.RealColumnEdit.CreateEditor())
            If m_Editor IsNot Nothing Then m_Editor.EditValue = GetRowCellValue(e.RowIndex, col)
            m_EditorTyped = False
            RaiseEvent ShownEditor(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Double-clicking a cell whose editor has buttons presses the first one, as a click on the cell's button would.</summary>
        Private Sub OnCellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
            Dim col = ColumnAt(e.ColumnIndex)
            Dim item = TryCast(col?.ColumnEdit, RepositoryItemButtonEdit)
            If item Is Nothing OrElse TypeOf item Is RepositoryItemPopupBase OrElse item.Buttons.Count = 0 OrElse Not IsValidRowHandle(e.RowIndex) Then Return
            FocusedRowHandle = e.RowIndex
            FocusedColumn = col
            ShowEditor()
            Dim ed = TryCast(m_Editor, DevExpress.XtraEditors.ButtonEdit)
            If ed IsNot Nothing Then ed.PerformClick(item.Buttons(0))
        End Sub

        ''' <summary>A list column offers its editor's rows or items, by their display text.</summary>
        Private Sub FillChoices(combo As DataGridViewComboBoxColumn, col As GridColumn, rowHandle As Integer)
            Dim texts As New List(Of String)
            Dim lookup = TryCast(col.ColumnEdit, RepositoryItemLookUpEditBase)
            Dim items = TryCast(col.ColumnEdit, RepositoryItemComboBox)
            If lookup IsNot Nothing Then
                texts.AddRange(lookup.ListRows().Select(Function(r) lookup.RowText(r)))
            ElseIf items IsNot Nothing Then
                For Each i In items.Items
                    texts.Add(items.GetDisplayText(i))
                Next
            End If
            Dim current = GetRowCellDisplayText(rowHandle, col)
            If Not texts.Contains(current) Then texts.Insert(0, current)
            combo.Items.Clear()
            combo.Items.AddRange(texts.Distinct().Cast(Of Object)().ToArray())
        End Sub

        ''' <summary>A shown value that a list column does not hold is not an error here.</summary>
        Private Sub OnDataError(sender As Object, e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
        End Sub

        Private Sub OnEditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
            RemoveHandler e.Control.TextChanged, AddressOf OnEditingTextChanged
            AddHandler e.Control.TextChanged, AddressOf OnEditingTextChanged
        End Sub

        Private Sub OnEditingTextChanged(sender As Object, e As EventArgs)
            If m_Editor IsNot Nothing AndAlso Table IsNot Nothing AndAlso Table.IsCurrentCellInEditMode Then
                m_Editor.EditValue = DirectCast(sender, Control).Text
                m_EditorTyped = True
            End If
        End Sub

        ''' <summary>A click or the space bar ticks a check box cell: the column's check editor follows, as when it is clicked itself (a handler of its EditValueChanged may post it at once).</summary>
        Private Sub OnCellContentClick(sender As Object, e As DataGridViewCellEventArgs)
            Dim check = TryCast(m_Editor, DevExpress.XtraEditors.CheckEdit)
            If check Is Nothing OrElse Not Table.IsCurrentCellInEditMode Then Return
            m_EditorTyped = True
            check.Checked = CBool(Table.CurrentCell.EditedFormattedValue)
        End Sub

        Private Sub OnCellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
            If m_Editor Is Nothing Then Return
            m_Editor = Nothing
            RaiseEvent HiddenEditor(Me, EventArgs.Empty)
        End Sub


        Friend Overridable Sub BestFitColumn(c As GridColumn)
            Dim t = Table, i = TableColumn(c)
            If t IsNot Nothing AndAlso i >= 0 AndAlso t.IsHandleCreated Then
                t.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells)
                c.Width = t.Columns(i).Width
            End If
        End Sub

        ''' <summary>
        ''' Sizes each column over all of its cells, and does nothing before the table has a handle;
        ''' BestFitMaxRowCount is not consulted, whereas DevExpress limits the measured rows by it.
        ''' </summary>
        Public Overridable Sub BestFitColumns()
            For Each c In VisibleColumns
                BestFitColumn(c)
            Next
        End Sub

        ' ---- output ----

        Private Function AsText(separator As String, rows As IEnumerable(Of Integer)) As String
            Dim sb As New Text.StringBuilder()
            Dim cols = VisibleColumns
            sb.AppendLine(String.Join(separator, cols.Select(Function(c) c.GetCaption())))
            For Each h In rows
                sb.AppendLine(String.Join(separator, cols.Select(Function(c) GetRowCellDisplayText(h, c))))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Copies only the selected cells' display texts, tab-separated, with no header line, even
        ''' though OptionsBehavior.CopyToClipboardWithColumnHeaders defaults to True; DevExpress
        ''' puts the column captions first when that option is on.
        ''' </summary>
        Public Overridable Sub CopyToClipboard()
            Dim rows = GetSelectedRows()
            Dim sb As New Text.StringBuilder()
            For Each h In rows
                sb.AppendLine(String.Join(vbTab, GetSelectedCells(h).Select(Function(c) GetRowCellDisplayText(h, c))))
            Next
            If sb.Length > 0 Then Clipboard.SetDataObject(sb.ToString())
        End Sub

        ''' <summary>Writes the visible rows as tab-separated text (a spreadsheet opens it).</summary>
        Public Sub ExportToXlsx(path As String)
            ' Writes plain tab-separated text to the given path, and ExportToXls does the same;
            ' DevExpress writes an Excel workbook in the named format.
            IO.File.WriteAllText(path, AsText(vbTab, Enumerable.Range(0, m_Rows.Count)))
        End Sub

        Public Sub ExportToXls(path As String)
            ExportToXlsx(path)
        End Sub

        Public Sub ExportToCsv(path As String)
            IO.File.WriteAllText(path, AsText(",", Enumerable.Range(0, m_Rows.Count)))
        End Sub

        Public Sub ShowPrintPreview()
            ' Opens a modal form that shows the rows as monospace text, and Print opens the same
            ' form; DevExpress builds a printable document through its printing system, and its
            ' Print sends that document to a printer.
            Using f As New Form With {.Text = "Print Preview", .Width = 800, .Height = 600}
                f.Controls.Add(New TextBox With {.Multiline = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both, .Text = AsText(vbTab, Enumerable.Range(0, m_Rows.Count)), .Font = New Font(FontFamily.GenericMonospace, 9)})
                f.ShowDialog()
            End Using
        End Sub

        Public Sub Print()
            ShowPrintPreview()
        End Sub
    End Class

    ''' <summary>Names a grid cell as the object a tool tip belongs to; equal cells keep the same tip.</summary>
    Public Class CellToolTipInfo
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellName As String
        Public Sub New(rowHandle As Integer, column As GridColumn, cellName As String)
            Me.RowHandle = rowHandle : Me.Column = column : Me.CellName = cellName
        End Sub
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, CellToolTipInfo)
            Return o IsNot Nothing AndAlso o.RowHandle = RowHandle AndAlso o.Column Is Column AndAlso o.CellName = CellName
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return RowHandle Xor If(Column Is Nothing, 0, Column.GetHashCode())
        End Function
    End Class

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
        Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
            Me.PrevFocusedRowHandle = prevFocusedRowHandle : Me.FocusedRowHandle = focusedRowHandle
        End Sub
    End Class
    Public Delegate Sub FocusedRowChangedEventHandler(sender As Object, e As FocusedRowChangedEventArgs)

    Public Class FocusedColumnChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevFocusedColumn As GridColumn
        Public ReadOnly Property FocusedColumn As GridColumn
        Public Sub New(prevFocusedColumn As GridColumn, focusedColumn As GridColumn)
            Me.PrevFocusedColumn = prevFocusedColumn : Me.FocusedColumn = focusedColumn
        End Sub
    End Class
    Public Delegate Sub FocusedColumnChangedEventHandler(sender As Object, e As FocusedColumnChangedEventArgs)

    Public Class RowEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
    End Class

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Sub New(rowHandle As Integer, column As GridColumn, value As Object)
            Me.RowHandle = rowHandle : Me.Column = column : Me.Value = value
        End Sub
    End Class
    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)

    Public Class CustomColumnDisplayTextEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Property DisplayText As String
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property ListSourceRowIndex As Integer
        Public ReadOnly Property IsForGroupRow As Boolean
        Public Sub New(column As GridColumn, value As Object, displayText As String, rowHandle As Integer, listSourceRowIndex As Integer)
            Me.Column = column : Me.Value = value : Me.DisplayText = displayText : Me.RowHandle = rowHandle : Me.ListSourceRowIndex = listSourceRowIndex
        End Sub
    End Class
    Public Delegate Sub CustomColumnDisplayTextEventHandler(sender As Object, e As CustomColumnDisplayTextEventArgs)

    Public Class CustomColumnDataEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property ListSourceRowIndex As Integer
        Public Property Value As Object
        Public ReadOnly Property IsGetData As Boolean
        Public ReadOnly Property Row As Object
        Public Sub New(column As GridColumn, listSourceRowIndex As Integer, value As Object, isGetData As Boolean, row As Object)
            Me.Column = column : Me.ListSourceRowIndex = listSourceRowIndex : Me.Value = value : Me.IsGetData = isGetData : Me.Row = row
        End Sub
        Public ReadOnly Property IsSetData As Boolean
            Get
                Return Not IsGetData
            End Get
        End Property
    End Class
    Public Delegate Sub CustomColumnDataEventHandler(sender As Object, e As CustomColumnDataEventArgs)

    Public Class CustomColumnSortEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value1 As Object
        Public ReadOnly Property Value2 As Object
        Public ReadOnly Property ListSourceRowIndex1 As Integer
        Public ReadOnly Property ListSourceRowIndex2 As Integer
        Public Property Result As Integer
        Public Property Handled As Boolean
        Public Sub New(column As GridColumn, value1 As Object, value2 As Object, index1 As Integer, index2 As Integer)
            Me.Column = column : Me.Value1 = value1 : Me.Value2 = value2 : ListSourceRowIndex1 = index1 : ListSourceRowIndex2 = index2
        End Sub
        Public Property RowObject1 As Object
        Public Property RowObject2 As Object
    End Class
    Public Delegate Sub CustomColumnSortEventHandler(sender As Object, e As CustomColumnSortEventArgs)

    Public Class RowFilterEventArgs
        Inherits EventArgs
        Public ReadOnly Property ListSourceRow As Integer
        Public Property Visible As Boolean
        Public Property Handled As Boolean
        Public Sub New(listSourceRow As Integer, visible As Boolean)
            Me.ListSourceRow = listSourceRow : Me.Visible = visible
        End Sub
    End Class
    Public Delegate Sub RowFilterEventHandler(sender As Object, e As RowFilterEventArgs)

    Public Class ColumnEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridColumn
        Public Sub New(column As GridColumn)
            Me.Column = column
        End Sub
    End Class
    Public Delegate Sub ColumnEventHandler(sender As Object, e As ColumnEventArgs)

    Public Class RowAllowEventArgs
        Inherits RowEventArgs
        Public Property Allow As Boolean
        Public Sub New(rowHandle As Integer, allow As Boolean)
            MyBase.New(rowHandle)
            Me.Allow = allow
        End Sub
    End Class
    Public Delegate Sub RowAllowEventHandler(sender As Object, e As RowAllowEventArgs)

    Public Class ValidateRowEventArgs
        Inherits RowEventArgs
        Public ReadOnly Property Row As Object
        Public Property Valid As Boolean = True
        Public Property ErrorText As String = ""
        Public Sub New(rowHandle As Integer, row As Object)
            MyBase.New(rowHandle)
            Me.Row = row
        End Sub
    End Class
    Public Delegate Sub ValidateRowEventHandler(sender As Object, e As ValidateRowEventArgs)

    Public Class InvalidRowExceptionEventArgs
        Inherits RowEventArgs
        Public Property ErrorText As String
        Public Property WindowCaption As String = ""
        Public Property ExceptionMode As ExceptionMode = ExceptionMode.DisplayError
        Public Sub New(errorText As String, rowHandle As Integer)
            MyBase.New(rowHandle)
            Me.ErrorText = errorText
        End Sub
    End Class
    Public Delegate Sub InvalidRowExceptionEventHandler(sender As Object, e As InvalidRowExceptionEventArgs)

    Public Class RowCellCustomDrawEventArgs
        Inherits EventArgs
        Public ReadOnly Property Cache As DevExpress.Utils.Drawing.GraphicsCache
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        Public Property DisplayText As String
        Public Property Handled As Boolean
        ''' <summary>Draws the cell's background and text now.</summary>
        Public Sub DefaultDraw()
            Appearance.FillRectangle(Cache, Bounds)
            Appearance.DrawString(Cache, DisplayText, Bounds)
        End Sub
        Public Sub New(g As Graphics, bounds As Rectangle, appearance As AppearanceObject, rowHandle As Integer, column As GridColumn, value As Object, displayText As String)
            Graphics = g : Cache = New DevExpress.Utils.Drawing.GraphicsCache(g) : Me.Bounds = bounds : Me.Appearance = appearance
            Me.RowHandle = rowHandle : Me.Column = column : CellValue = value : Me.DisplayText = displayText
        End Sub
    End Class
    Public Delegate Sub RowCellCustomDrawEventHandler(sender As Object, e As RowCellCustomDrawEventArgs)
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class FilterControlEventArgs
        Inherits EventArgs
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
    Public Enum NewItemRowPosition
        None
        Top
        Bottom
    End Enum

    Public Enum GridMultiSelectMode
        RowSelect
        CellSelect
    End Enum

    Public Enum DrawFocusRectStyle
        None
        CellFocus
        RowFocus
        RowFullFocus
    End Enum

    Public Enum GroupFooterShowMode
        Hidden
        VisibleIfExpanded
        VisibleAlways
    End Enum

    Public Enum GridMenuType
        User
        Column
        Group
        Summary
        Row
    End Enum

    ''' <summary>
    ''' ApplyOptions passes only ShowIndicator, ShowColumnHeaders, ColumnAutoWidth and the two line
    ''' settings to the table. The group panel, footer, auto filter row, preview and new item row
    ''' options are stored but draw nothing, unlike in DevExpress.
    ''' </summary>
    Public Class GridOptionsView
        Public Property ColumnAutoWidth As Boolean = True
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowFooter As Boolean
        Public Property ShowHorizontalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowVerticalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowPreview As Boolean
        Public Property ShowBands As Boolean = True
        Public Property ShowChildrenInGroupPanel As Boolean
        Public Property ShowFilterPanelMode As DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property AllowHtmlDrawHeaders As Boolean
        Public Property AutoCalcPreviewLineCount As Boolean
        Public Property NewItemRowPosition As NewItemRowPosition
        Public Property GroupFooterShowMode As GroupFooterShowMode = GroupFooterShowMode.VisibleIfExpanded
        Public Property RowAutoHeight As Boolean
        Public Property ShowDetailButtons As Boolean = True
    End Class

    Public Class GridOptionsBehavior
        Friend m_View As DevExpress.XtraGrid.Views.Base.ColumnView
        Private m_Editable As Boolean = True

        ''' <summary>Set after the columns are laid out (as a screen's Locked is), it reaches the table.</summary>
        Public Property Editable As Boolean
            Get
                Return m_Editable
            End Get
            Set(value As Boolean)
                If m_Editable = value Then Return
                m_Editable = value
                m_View?.ColumnsChanged()
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
        Public Property AllowAddRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowDeleteRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AutoExpandAllGroups As Boolean
        Public Property AutoPopulateColumns As Boolean = True
        Public Property CopyToClipboardWithColumnHeaders As Boolean = True
        Public Property EditorShowMode As Integer
        Public Property FocusLeaveOnTab As Boolean
        Public Property ImmediateUpdateRowPosition As Boolean = True
        Public Property AllowIncrementalSearch As Boolean
    End Class

    Public Class GridOptionsSelection
        Public Property MultiSelect As Boolean
        Public Property MultiSelectMode As GridMultiSelectMode
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
        Public Property EnableAppearanceHideSelection As Boolean = True
        Public Property InvertSelection As Boolean
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowFilter As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowQuickHideColumns As Boolean = True
        Public Property AllowBandMoving As Boolean = True
        Public Property AllowBandResizing As Boolean = True
        Public Property AllowChangeColumnParent As Boolean
        Public Property AllowRowSizing As Boolean
        Public Property CustomizationFormSearchBoxVisible As Boolean
    End Class

    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
        Public Property EnableGroupPanelMenu As Boolean = True
        Public Property ShowAutoFilterRowItem As Boolean = True
        Public Property ShowGroupSummaryEditorItem As Boolean
        Public Property ShowAddNewSummaryItem As DefaultBoolean
    End Class

    Public Class GridOptionsFind
        Public Property AllowFindPanel As Boolean = True
        Public Property AlwaysVisible As Boolean
        Public Property FindDelay As Integer = 1000
    End Class

    Public Class GridOptionsPrint
        Public Property AutoWidth As Boolean = True
        Public Property ExpandAllDetails As Boolean
        Public Property PrintDetails As Boolean
        Public Property PrintHeader As Boolean = True
    End Class

    Public Class GridOptionsNavigation
        Public Property UseAdvHorzNavigation As Boolean = True
        Public Property UseAdvVertNavigation As Boolean = True
        Public Property AutoFocusNewRow As Boolean
        Public Property EnterMoveNextColumn As Boolean
        Public Property UseTabKey As Boolean = True
    End Class

    Public Class GridOptionsDetail
        Public Property EnableMasterViewMode As Boolean = True
        Public Property ShowDetailTabs As Boolean = True
        Public Property AllowExpandEmptyDetails As Boolean
    End Class

    Public Class GridOptionsHint
        Public Property ShowCellHints As Boolean = True
        Public Property ShowColumnHeaderHints As Boolean = True
    End Class

    Public Class GridOptionsFilter
        Public Property AllowFilterEditor As Boolean = True
        Public Property AllowColumnMRUFilterList As Boolean = True
        Public Property UseNewCustomFilterDialog As Boolean
        Public Property AllowMultiSelectInCheckedFilterPopup As Boolean = True
    End Class

    Public Class GridOptionsLayout
        Public ReadOnly Property Columns As New OptionsColumnLayout()
        Public Property StoreAllOptions As Boolean
        Public Property StoreAppearance As Boolean
    End Class

    Public Class OptionsColumnLayout
        Public Property AddNewColumns As Boolean = True
        Public Property RemoveOldColumns As Boolean = True
        Public Property StoreAllOptions As Boolean
    End Class

    Public Class GridViewAppearances
        Inherits DevExpress.XtraGrid.Views.Base.ViewAppearances
    End Class

    ''' <summary>The plain grid view, with its options and drawing events.</summary>
    Public Class GridView
        Inherits DevExpress.XtraGrid.Views.Base.ColumnView
        Private m_ShowingFind As Boolean
        Public ReadOnly Property OptionsView As New GridOptionsView()
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior() With {.m_View = Me}
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection()
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization()
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu()
        Public ReadOnly Property OptionsFind As New GridOptionsFind()
        Public ReadOnly Property OptionsPrint As New GridOptionsPrint()
        Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation()
        Public ReadOnly Property OptionsDetail As New GridOptionsDetail()
        Public ReadOnly Property OptionsHint As New GridOptionsHint()
        Public ReadOnly Property OptionsFilter As New GridOptionsFilter()
        Public ReadOnly Property OptionsLayout As New GridOptionsLayout()
        Public ReadOnly Property GroupSummarySortInfo As New GroupSummarySortInfoCollection()
        Public Property FocusRectStyle As DrawFocusRectStyle = DrawFocusRectStyle.CellFocus
        Public Property RowSeparatorHeight As Integer
        Public Property IndicatorWidth As Integer = -1
        Public Property VertScrollVisibility As DevExpress.XtraGrid.Views.Base.ScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Auto
        Public Property HorzScrollVisibility As DevExpress.XtraGrid.Views.Base.ScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Auto
        Public Property BestFitMaxRowCount As Integer = -1
        Public Property CustomizationFormBounds As Rectangle
        Public Property GroupFormat As String = ""
        Public Property NewItemRowText As String = ""
        Public Property RowHeight As Integer = -1
        Public Property PreviewFieldName As String = ""
        Public Property LevelIndent As Integer = -1
        Public Property GroupPanelText As String = ""
        Public Property ScrollStyle As Integer

        Public Event RowCellStyle As RowCellStyleEventHandler
        Public Event RowStyle As RowStyleEventHandler
        Public Event CustomDrawCell As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler
        Public Event CustomDrawRowIndicator As RowIndicatorCustomDrawEventHandler
        Public Event CustomDrawColumnHeader As ColumnHeaderCustomDrawEventHandler
        Public Event PopupMenuShowing As PopupMenuShowingEventHandler
        Public Event RowClick As RowClickEventHandler
        Public Event RowCellClick As RowCellClickEventHandler
        Public Event ShowCustomizationForm As EventHandler
        Public Event HideCustomizationForm As EventHandler
        Public Event FilterEditorCreated(sender As Object, e As DevExpress.XtraGrid.Views.Base.FilterControlEventArgs)
        Public Event CalcRowHeight As EventHandler
        Public Event DragObjectDrop As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(ownerGrid As GridControl)
            If ownerGrid IsNot Nothing Then SetGridControl(ownerGrid)
        End Sub

        Protected Overrides ReadOnly Property AutoPopulate As Boolean
            Get
                Return OptionsBehavior.AutoPopulateColumns
            End Get
        End Property

        Protected Overrides ReadOnly Property Editable As Boolean
            Get
                Return OptionsBehavior.Editable AndAlso Not OptionsBehavior.ReadOnly
            End Get
        End Property

        Public ReadOnly Property GroupCount As Integer
            Get
                Return SortInfo.GroupCount
            End Get
        End Property

        Public ReadOnly Property GroupedColumns As List(Of GridColumn)
            Get
                Return Columns.Cast(Of GridColumn)().Where(Function(c) c.GroupIndex >= 0).OrderBy(Function(c) c.GroupIndex).ToList()
            End Get
        End Property

        Friend Overrides Sub ApplyOptions(t As DataGridView)
            t.RowHeadersVisible = OptionsView.ShowIndicator
            t.ColumnHeadersVisible = OptionsView.ShowColumnHeaders
            t.MultiSelect = OptionsSelection.MultiSelect
            t.SelectionMode = If(OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect OrElse FocusRectStyle = DrawFocusRectStyle.RowFocus OrElse FocusRectStyle = DrawFocusRectStyle.RowFullFocus, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            t.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving
            t.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing
            t.ReadOnly = Not Editable
            t.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            ' The lines disappear only when both settings are False, and then both kinds go at
            ' once; with just one of them False the table still draws every border, whereas
            ' DevExpress hides horizontal and vertical lines separately.
            t.CellBorderStyle = If(OptionsView.ShowHorizontalLines = DefaultBoolean.False AndAlso OptionsView.ShowVerticalLines = DefaultBoolean.False, DataGridViewCellBorderStyle.None, DataGridViewCellBorderStyle.Single)
        End Sub

        Friend Overrides Sub OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(sender, e)
            Dim c = TryCast(DirectCast(sender, DataGridView).Columns(e.ColumnIndex).Tag, GridColumn)
            If c Is Nothing OrElse Not IsValidRowHandle(e.RowIndex) Then Return
            Dim rowApp As New AppearanceObject()
            RaiseEvent RowStyle(Me, New RowStyleEventArgs(e.RowIndex, rowApp))
            Dim app As New AppearanceObject()
            app.Assign(c.AppearanceCell)
            RaiseEvent RowCellStyle(Me, New RowCellStyleEventArgs(e.RowIndex, c, GetRowCellValue(e.RowIndex, c), app))
            If rowApp.Options.UseBackColor Then e.CellStyle.BackColor = rowApp.BackColor
            If rowApp.Options.UseForeColor Then e.CellStyle.ForeColor = rowApp.ForeColor
            ' The cell appearance from RowCellStyle always overrides RowStyle, and
            ' RowStyleEventArgs.HighPriority is ignored; in DevExpress, HighPriority lets the row
            ' appearance override cell appearances.
            If app.Options.UseBackColor Then e.CellStyle.BackColor = app.BackColor
            If app.Options.UseForeColor Then e.CellStyle.ForeColor = app.ForeColor
            If app.Options.UseFont Then e.CellStyle.Font = app.Font
        End Sub

        Friend Overrides Sub OnCellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            Dim t = DirectCast(sender, DataGridView)
            If e.ColumnIndex < 0 Then
                If e.RowIndex >= 0 Then
                    Dim info As New DevExpress.XtraGrid.Views.Grid.Drawing.IndicatorObjectInfoArgs With {.Bounds = e.CellBounds, .Graphics = e.Graphics, .IsRowIndicator = True}
                    Dim a As New RowIndicatorCustomDrawEventArgs(e.Graphics, e.CellBounds, e.RowIndex, info)
                    RaiseEvent CustomDrawRowIndicator(Me, a)
                    If Not String.IsNullOrEmpty(info.DisplayText) Then
                        e.PaintBackground(e.ClipBounds, False)
                        TextRenderer.DrawText(e.Graphics, info.DisplayText, t.Font, e.CellBounds, SystemColors.ControlText)
                        e.Handled = True
                    End If
                End If
                Return
            End If
            Dim c = TryCast(t.Columns(e.ColumnIndex).Tag, GridColumn)
            If c Is Nothing Then Return
            If e.RowIndex < 0 Then
                Dim info As New DevExpress.XtraGrid.Drawing.GridColumnInfoArgs With {.Column = c, .Bounds = e.CellBounds, .CaptionRect = Rectangle.Inflate(e.CellBounds, -4, 0), .Caption = c.GetCaption(), .Graphics = e.Graphics}
                Dim h As New ColumnHeaderCustomDrawEventArgs(e.Graphics, c, info)
                RaiseEvent CustomDrawColumnHeader(Me, h)
                e.Handled = h.Handled
                Return
            End If
            If Not IsValidRowHandle(e.RowIndex) Then Return
            Dim app As New AppearanceObject()
            app.Assign(c.AppearanceCell)
            Dim args As New DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs(e.Graphics, e.CellBounds, app, e.RowIndex, c, GetRowCellValue(e.RowIndex, c), Convert.ToString(e.FormattedValue))
            RaiseEvent CustomDrawCell(Me, args)
            If args.Handled Then
                e.Handled = True
            ElseIf args.DisplayText <> Convert.ToString(e.FormattedValue) OrElse app.Options.UseForeColor Then
                e.PaintBackground(e.ClipBounds, (e.State And DataGridViewElementStates.Selected) <> 0)
                TextRenderer.DrawText(e.Graphics, args.DisplayText, e.CellStyle.Font, e.CellBounds, If(app.Options.UseForeColor, app.ForeColor, e.CellStyle.ForeColor), TextFormatFlags.VerticalCenter Or If(c.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far, TextFormatFlags.Right, TextFormatFlags.Left))
                e.Handled = True
            End If
        End Sub

        Friend Overrides Sub Attach()
            MyBase.Attach()
            AddHandler GridControl.Table.CellMouseClick, AddressOf OnCellMouseClick
        End Sub

        Friend Overrides Sub Detach()
            RemoveHandler GridControl.Table.CellMouseClick, AddressOf OnCellMouseClick
            MyBase.Detach()
        End Sub

        Private Sub OnCellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            Dim t = DirectCast(sender, DataGridView)
            Dim p = t.PointToClient(Control.MousePosition)
            Dim hit = CalcHitInfo(p)
            If e.Button = MouseButtons.Right Then
                Dim menuType = If(e.RowIndex < 0, GridMenuType.Column, GridMenuType.Row)
                Dim menu As DevExpress.XtraGrid.Menu.GridViewMenu = If(menuType = GridMenuType.Column AndAlso hit.Column IsNot Nothing, New DevExpress.XtraGrid.Menu.GridViewColumnMenu(Me, hit.Column), Nothing)
                Dim args As New PopupMenuShowingEventArgs(menuType, menu, hit, p)
                If menuType = GridMenuType.Column AndAlso Not OptionsMenu.EnableColumnMenu Then args.Allow = False
                RaiseEvent PopupMenuShowing(Me, args)
                If args.Allow AndAlso args.Menu IsNot Nothing Then args.Menu.Show(t, p)
                Return
            End If
            If e.RowIndex >= 0 Then
                Dim d As New DXMouseEventArgs(e.Button, e.Clicks, p.X, p.Y, 0)
                RaiseEvent RowClick(Me, New RowClickEventArgs(d, e.RowIndex))
                If hit.Column IsNot Nothing Then RaiseEvent RowCellClick(Me, New RowCellClickEventArgs(d, e.RowIndex, hit.Column))
            End If
        End Sub

        ''' <summary>What is at a point of the grid: row, column, header or indicator.</summary>
        Public Function CalcHitInfo(pt As Point) As GridHitInfo
            Dim info As New GridHitInfo With {.HitPoint = pt, .View = Me}
            Dim t = Table
            If t Is Nothing Then Return info
            Dim h = t.HitTest(pt.X, pt.Y)
            If h.ColumnIndex >= 0 Then info.Column = TryCast(t.Columns(h.ColumnIndex).Tag, GridColumn)
            Select Case h.Type
                Case DataGridViewHitTestType.Cell
                    info.RowHandle = h.RowIndex
                    info.HitTest = GridHitTest.RowCell
                Case DataGridViewHitTestType.ColumnHeader
                    info.HitTest = GridHitTest.Column
                Case DataGridViewHitTestType.RowHeader
                    info.RowHandle = h.RowIndex
                    info.HitTest = GridHitTest.RowIndicator
                Case DataGridViewHitTestType.TopLeftHeader
                    info.HitTest = GridHitTest.ColumnButton
                Case Else
                    info.HitTest = GridHitTest.EmptyRow
            End Select
            Return info
        End Function

        Public Function CalcHitInfo(x As Integer, y As Integer) As GridHitInfo
            Return CalcHitInfo(New Point(x, y))
        End Function

        Public Overridable Function IsExistAnyRowFooterCell(rowHandle As Integer) As Boolean
            Return GroupSummary.Count > 0
        End Function

        ''' <summary>
        ''' This method and CollapseAllGroups have empty bodies, since there are no group rows here;
        ''' DevExpress expands or collapses every group row.
        ''' </summary>
        Public Sub ExpandAllGroups()
        End Sub

        Public Sub CollapseAllGroups()
        End Sub

        Public Sub ShowCustomization()
            ' This only raises ShowCustomizationForm: no form opens and CustomizationForm stays
            ' Nothing, whereas DevExpress shows its Customization Form and returns it from
            ' CustomizationForm.
            RaiseEvent ShowCustomizationForm(Me, EventArgs.Empty)
        End Sub

        Public Sub HideCustomization()
            RaiseEvent HideCustomizationForm(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property CustomizationForm As Form
            Get
                Return Nothing
            End Get
        End Property

        Public Sub ShowFindPanel()
            ' This only sets the flag that IsFindPanelVisible reads; no find panel appears and no
            ' rows are searched, unlike in DevExpress.
            m_ShowingFind = True
        End Sub

        Public Sub HideFindPanel()
            m_ShowingFind = False
        End Sub

        Public ReadOnly Property IsFindPanelVisible As Boolean
            Get
                Return m_ShowingFind
            End Get
        End Property

        ''' <summary>Lets the user type a filter as criteria text.</summary>
        Public Sub ShowFilterEditor(column As GridColumn)
            RaiseEvent FilterEditorCreated(Me, New DevExpress.XtraGrid.Views.Base.FilterControlEventArgs())
            ' A single InputBox of criteria text replaces DevExpress's filter editor dialog; the
            ' column argument is ignored, and FilterEditorCreated carries no editor.
            Dim text = InputBox("Filter:", "Filter Editor", ActiveFilterString)
            If text <> "" OrElse ActiveFilterString <> "" Then ActiveFilterString = text
        End Sub

        Public Sub ShowUnboundExpressionEditor(column As GridColumn)
            ' The expression is asked for in an InputBox instead of DevExpress's Expression
            ' Editor.
            Dim text = InputBox("Expression:", column.GetCaption(), column.UnboundExpression)
            If text <> "" Then column.UnboundExpression = text : RefreshData()
        End Sub

        Public Overrides Function GetViewInfo() As Object
            ' Each call, like each read of ViewInfo, builds a new GridViewInfo over the current
            ' table; DevExpress returns the view's single ViewInfo object, so its identity and any
            ' state set on it persist between calls there.
            Return New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo(Me)
        End Function

        Public ReadOnly Property ViewInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
            Get
                Return New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo(Me)
            End Get
        End Property

        Protected Friend ReadOnly Property Handler As DevExpress.XtraGrid.Views.Grid.Handler.GridHandler = New DevExpress.XtraGrid.Views.Grid.Handler.GridHandler()
    End Class

    Public Class InitNewRowEventArgs
        Inherits DevExpress.XtraGrid.Views.Base.RowEventArgs
        Public Sub New(rowHandle As Integer)
            MyBase.New(rowHandle)
        End Sub
    End Class
    Public Delegate Sub InitNewRowEventHandler(sender As Object, e As InitNewRowEventArgs)

    Public Class RowCellStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        Public ReadOnly Property Appearance As AppearanceObject
        Public Sub New(rowHandle As Integer, column As GridColumn, cellValue As Object, appearance As AppearanceObject)
            Me.RowHandle = rowHandle : Me.Column = column : Me.CellValue = cellValue : Me.Appearance = appearance
        End Sub
    End Class
    Public Delegate Sub RowCellStyleEventHandler(sender As Object, e As RowCellStyleEventArgs)

    Public Class RowStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As AppearanceObject
        Public Property HighPriority As Boolean
        Public Sub New(rowHandle As Integer, appearance As AppearanceObject)
            Me.RowHandle = rowHandle : Me.Appearance = appearance
        End Sub
    End Class
    Public Delegate Sub RowStyleEventHandler(sender As Object, e As RowStyleEventArgs)

    Public Class RowIndicatorCustomDrawEventArgs
        Inherits EventArgs
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Info As DevExpress.XtraGrid.Views.Grid.Drawing.IndicatorObjectInfoArgs
        Public Property Handled As Boolean
        Public Sub New(g As Graphics, bounds As Rectangle, rowHandle As Integer, info As DevExpress.XtraGrid.Views.Grid.Drawing.IndicatorObjectInfoArgs)
            Graphics = g : Me.Bounds = bounds : Me.RowHandle = rowHandle : Me.Info = info
        End Sub
    End Class
    Public Delegate Sub RowIndicatorCustomDrawEventHandler(sender As Object, e As RowIndicatorCustomDrawEventArgs)

    Public Class ColumnHeaderCustomDrawEventArgs
        Inherits EventArgs
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Cache As DevExpress.Utils.Drawing.GraphicsCache
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Info As DevExpress.XtraGrid.Drawing.GridColumnInfoArgs
        Public ReadOnly Property Painter As New DevExpress.XtraGrid.Drawing.HeaderObjectPainter()
        Public Property Handled As Boolean
        Public Sub New(g As Graphics, column As GridColumn, info As DevExpress.XtraGrid.Drawing.GridColumnInfoArgs)
            Graphics = g : Cache = New DevExpress.Utils.Drawing.GraphicsCache(g) : Me.Column = column : Me.Info = info
            info.Cache = Cache
        End Sub
        Public ReadOnly Property Bounds As Rectangle
            Get
                Return Info.Bounds
            End Get
        End Property
    End Class
    Public Delegate Sub ColumnHeaderCustomDrawEventHandler(sender As Object, e As ColumnHeaderCustomDrawEventArgs)

    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public ReadOnly Property MenuType As GridMenuType
        Public Property Menu As DevExpress.XtraGrid.Menu.GridViewMenu
        Public ReadOnly Property HitInfo As GridHitInfo
        Public ReadOnly Property Point As Point
        Public Property Allow As Boolean = True
        Public Sub New(menuType As GridMenuType, menu As DevExpress.XtraGrid.Menu.GridViewMenu, hitInfo As GridHitInfo, point As Point)
            Me.MenuType = menuType : Me.Menu = menu : Me.HitInfo = hitInfo : Me.Point = point
        End Sub
    End Class
    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    Public Class RowClickEventArgs
        Inherits DXMouseEventArgs
        Public ReadOnly Property RowHandle As Integer
        Public Sub New(e As MouseEventArgs, rowHandle As Integer)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.RowHandle = rowHandle
        End Sub
    End Class
    Public Delegate Sub RowClickEventHandler(sender As Object, e As RowClickEventArgs)

    Public Class RowCellClickEventArgs
        Inherits RowClickEventArgs
        Public ReadOnly Property Column As GridColumn
        Public Sub New(e As MouseEventArgs, rowHandle As Integer, column As GridColumn)
            MyBase.New(e, rowHandle)
            Me.Column = column
        End Sub
    End Class
    Public Delegate Sub RowCellClickEventHandler(sender As Object, e As RowCellClickEventArgs)
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.Drawing
    Public Class IndicatorObjectInfoArgs
        Inherits DevExpress.Utils.Drawing.ObjectInfoArgs
        Public Property DisplayText As String
        Public Property ImageIndex As Integer = -1
        Public Property IsRowIndicator As Boolean
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Drawing
    Public Class HeaderObjectPainter
        Inherits DevExpress.Utils.Drawing.ObjectPainter
        ''' <summary>Draws a header: background, caption and the inner elements (sort glyphs).</summary>
        Public Overrides Sub DrawObject(e As DevExpress.Utils.Drawing.ObjectInfoArgs)
            Dim info = TryCast(e, GridColumnInfoArgs)
            Dim g = If(e.Graphics, e.Cache?.Graphics)
            If g Is Nothing Then Return
            ' The header is painted with system colors, a plain border and Control.DefaultFont;
            ' DevExpress's header painter draws the skin's header element with the column's header
            ' appearance.
            g.FillRectangle(SystemBrushes.Control, e.Bounds)
            ControlPaint.DrawBorder(g, e.Bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            If info Is Nothing Then Return
            TextRenderer.DrawText(g, info.Caption, Control.DefaultFont, info.CaptionRect, SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            For Each el In info.InnerElements
                If el.ElementInfo.Graphics Is Nothing Then el.ElementInfo.Graphics = g
                el.ElementPainter.DrawObject(el.ElementInfo)
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
    Public Enum GridHitTest
        None
        Column
        ColumnButton
        ColumnEdge
        RowCell
        RowIndicator
        EmptyRow
        GroupPanel
        Footer
        RowEdge
    End Enum

    Public Class GridHitInfo
        Public Property HitTest As GridHitTest
        Public Property RowHandle As Integer = GridControl.InvalidRowHandle
        Public Property Column As GridColumn
        Public Property HitPoint As Point
        Public Property View As GridView
        Public ReadOnly Property InRow As Boolean
            Get
                Return RowHandle >= 0
            End Get
        End Property
        Public ReadOnly Property InRowCell As Boolean
            Get
                Return HitTest = GridHitTest.RowCell
            End Get
        End Property
        Public ReadOnly Property InColumn As Boolean
            Get
                Return HitTest = GridHitTest.Column
            End Get
        End Property
        Public ReadOnly Property InColumnPanel As Boolean
            Get
                Return HitTest = GridHitTest.Column OrElse HitTest = GridHitTest.ColumnEdge
            End Get
        End Property
        Public ReadOnly Property InGroupColumn As Boolean
            Get
                ' Always False, like InFilterPanel, because CalcHitInfo never reports a group
                ' panel or filter panel; in DevExpress these are True over a grouped column in the
                ' group panel and over the filter panel.
                Return False
            End Get
        End Property
        Public ReadOnly Property InFilterPanel As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return HitTest <> GridHitTest.None
            End Get
        End Property
    End Class

    Public Class GridViewInfo
        Private ReadOnly m_View As GridView
        Public Sub New(view As GridView)
            m_View = view
        End Sub
        Public ReadOnly Property View As GridView
            Get
                Return m_View
            End Get
        End Property
        ''' <summary>Where a cell is drawn in the grid.</summary>
        Public Function GetGridCellInfo(rowHandle As Integer, column As GridColumn) As GridCellInfo
            Dim t = m_View.Table, c = m_View.TableColumn(column)
            If t Is Nothing OrElse c < 0 OrElse Not m_View.IsValidRowHandle(rowHandle) Then Return Nothing
            Return New GridCellInfo With {.Bounds = t.GetCellDisplayRectangle(c, rowHandle, False), .RowHandle = rowHandle, .Column = column}
        End Function
        Public ReadOnly Property ViewRects As New GridViewRects()
        ''' <summary>The header of a column: its bounds in the grid.</summary>
        Public Function ColumnsInfo(column As GridColumn) As DevExpress.XtraGrid.Drawing.GridColumnInfoArgs
            Dim t = m_View.Table, c = m_View.TableColumn(column)
            If t Is Nothing OrElse c < 0 Then Return Nothing
            Dim r = t.GetCellDisplayRectangle(c, -1, False)
            Return New DevExpress.XtraGrid.Drawing.GridColumnInfoArgs With {.Column = column, .Bounds = r, .CaptionRect = r, .Caption = column.GetCaption()}
        End Function
        ''' <summary>The height the rows and headers need, at most the given bounds' height when not all.</summary>
        Public Function CalcRealViewHeight(bounds As Rectangle, all As Boolean) As Integer
            Dim t = m_View.Table
            Dim rowHeight = If(t Is Nothing, 20, t.RowTemplate.Height)
            Dim header = If(t Is Nothing OrElse Not t.ColumnHeadersVisible, 0, t.ColumnHeadersHeight)
            Dim h = header + rowHeight * m_View.RowCount + 2
            Return If(all, h, Math.Min(h, bounds.Height))
        End Function
    End Class

    Public Class GridViewRects
        Public Property Rows As Rectangle
        Public Property ColumnPanel As Rectangle
    End Class

    Public Class GridCellInfo
        Public Property Bounds As Rectangle
        Public Property RowHandle As Integer
        Public Property Column As GridColumn
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.Handler
    Public Class GridHandler
        ''' <summary>
        ''' The view never sets this on a mouse press, so it stays an empty hit info; DevExpress's
        ''' handler records here what was under the mouse when a button went down.
        ''' </summary>
        Public Property DownPointHitInfo As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo()
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid
    Public Class GridBand
        Inherits Component
        Private m_Visible As Boolean = True
        Public Property Name As String = ""
        Public Property Caption As String = ""
        Public Property Width As Integer = 75
        Public Property VisibleIndex As Integer
        Public Property MinWidth As Integer
        Public Property Fixed As FixedStyle
        Public Property Tag As Object
        Public Property RowCount As Integer = 1
        Public ReadOnly Property AppearanceHeader As New AppearanceObject()
        Public ReadOnly Property OptionsBand As New OptionsBand()
        Public ReadOnly Property Columns As GridBandColumnCollection
        Public Sub New()
            Columns = New GridBandColumnCollection(Me)
        End Sub
        Public ReadOnly Property Children As New GridBandCollection()
        Public Property ParentBand As GridBand
        Friend m_View As BandedGridView
        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value
                m_View?.ColumnsChanged()
            End Set
        End Property
        Public ReadOnly Property View As BandedGridView
            Get
                Return m_View
            End Get
        End Property
    End Class

    Public Class OptionsBand
        Public Property AllowMove As Boolean = True
        Public Property AllowSize As Boolean = True
        Public Property AllowHotTrack As Boolean = True
        Public Property ShowCaption As Boolean = True
        Public Property FixedWidth As Boolean
        Public Property AllowPress As Boolean = True
    End Class

    Public Class GridBandColumnCollection
        Inherits List(Of BandedGridColumn)
        Private ReadOnly m_Band As GridBand
        Public Sub New(band As GridBand)
            m_Band = band
        End Sub
        Public Overloads Sub Add(column As BandedGridColumn)
            If Contains(column) Then Return
            MyBase.Add(column)
            If column.OwnerBand IsNot m_Band Then column.OwnerBand = m_Band
            m_Band.View?.ColumnsChanged()
        End Sub
        Public Overloads Sub Remove(column As BandedGridColumn)
            MyBase.Remove(column)
            m_Band.View?.ColumnsChanged()
        End Sub
    End Class

    Public Class GridBandCollection
        Inherits List(Of GridBand)
        Friend m_View As BandedGridView
        Public Overloads Sub Add(band As GridBand)
            band.m_View = m_View
            MyBase.Add(band)
        End Sub
        Public Overloads Sub AddRange(bands() As GridBand)
            For Each b In bands
                Add(b)
            Next
        End Sub
        Public Function AddBand(caption As String) As GridBand
            Dim b As New GridBand With {.Caption = caption}
            Add(b)
            Return b
        End Function
        Default Public Overloads ReadOnly Property Item(name As String) As GridBand
            Get
                Return Find(Function(b) b.Name = name)
            End Get
        End Property
    End Class

    Public Class BandedGridColumn
        Inherits GridColumn
        Private m_Band As GridBand
        Public Property RowIndex As Integer
        Public Property ColVIndex As Integer
        Public Property AutoFillDown As Boolean
        Public Property RowCount As Integer = 1
        Public Property OwnerBand As GridBand
            Get
                Return m_Band
            End Get
            Set(value As GridBand)
                If m_Band IsNot Nothing Then m_Band.Columns.Remove(Me)
                m_Band = value
                If value IsNot Nothing AndAlso Not value.Columns.Contains(Me) Then value.Columns.Add(Me)
            End Set
        End Property
    End Class

    ''' <summary>A grid view whose columns sit in bands; columns of hidden bands are not shown.</summary>
    Public Class BandedGridView
        Inherits GridView
        Public ReadOnly Property Bands As New GridBandCollection()
        Public Property BandPanelRowHeight As Integer = -1
        Public Property ColumnPanelRowHeight As Integer = -1
        Public Property MinBandPanelRowCount As Integer = 1
        Public Sub New()
            Bands.m_View = Me
        End Sub
        Public Sub New(ownerGrid As GridControl)
            MyBase.New(ownerGrid)
            Bands.m_View = Me
        End Sub
        Friend Overrides Function CreateColumn() As GridColumn
            Return New BandedGridColumn()
        End Function
        Friend Overrides Function CreateColumnCollection() As GridColumnCollection
            Return New BandedGridColumnCollection(Me)
        End Function
        ''' <summary>Only columns in visible bands show: band by band, then by row and place in the band.</summary>
        Public Overrides ReadOnly Property VisibleColumns As List(Of GridColumn)
            Get
                If Bands.Count = 0 Then Return MyBase.VisibleColumns
                Dim result As New List(Of GridColumn)
                ' Each band's columns come out in a single line, ordered by RowIndex then
                ' VisibleIndex, and ColVIndex is not used; DevExpress stacks columns with
                ' different RowIndex values as separate lines inside the band. Only top-level
                ' bands are read, so columns in a band's Children never show, whereas DevExpress
                ' shows the columns of nested bands.
                For Each b In Bands.Where(Function(x) x.Visible).OrderBy(Function(x) x.VisibleIndex)
                    result.AddRange(b.Columns.Where(Function(c) c.Visible AndAlso MyBase.Columns.Contains(c)).OrderBy(Function(c) c.RowIndex).ThenBy(Function(c) c.VisibleIndex))
                Next
                Return result
            End Get
        End Property
        Public Shadows ReadOnly Property Columns As BandedGridColumnCollection
            Get
                Return DirectCast(MyBase.Columns, BandedGridColumnCollection)
            End Get
        End Property
        Public Shadows Function CalcHitInfo(pt As Point) As DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo
            Dim g = MyBase.CalcHitInfo(pt)
            Return New DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo(g)
        End Function
        Public Shadows Function CalcHitInfo(x As Integer, y As Integer) As DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo
            Return CalcHitInfo(New Point(x, y))
        End Function
    End Class

    ''' <summary>The banded view's columns, typed as banded columns.</summary>
    Public Class BandedGridColumnCollection
        Inherits GridColumnCollection
        Implements IEnumerable(Of BandedGridColumn)
        Public Sub New(view As BandedGridView)
            MyBase.New(view)
        End Sub
        Default Public Shadows ReadOnly Property Item(index As Integer) As BandedGridColumn
            Get
                Return DirectCast(MyBase.Item(index), BandedGridColumn)
            End Get
        End Property
        Default Public Shadows ReadOnly Property Item(fieldName As String) As BandedGridColumn
            Get
                Return TryCast(ColumnByFieldName(fieldName), BandedGridColumn)
            End Get
        End Property
        Public Shadows Function AddField(fieldName As String) As BandedGridColumn
            Return DirectCast(MyBase.AddField(fieldName), BandedGridColumn)
        End Function
        Public Shadows Function GetEnumerator() As IEnumerator(Of BandedGridColumn) Implements IEnumerable(Of BandedGridColumn).GetEnumerator
            Return InnerList.Cast(Of BandedGridColumn)().GetEnumerator()
        End Function
    End Class

    Public Class AdvBandedGridView
        Inherits BandedGridView
        Public Sub New()
        End Sub
        Public Sub New(ownerGrid As GridControl)
            MyBase.New(ownerGrid)
        End Sub
        Public Sub SetColumnWidth(column As BandedGridColumn, width As Integer)
            column.Width = width
        End Sub

        Public Sub SetColumnPosition(column As BandedGridColumn, rowIndex As Integer, colIndex As Integer)
            column.RowIndex = rowIndex
            ' The stored ColVIndex does not change the order in which the columns appear here,
            ' whereas DevExpress's advanced banded view places the column by it.
            column.ColVIndex = colIndex
            ColumnsChanged()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
    Public Enum BandedGridHitTest
        None
        Column
        ColumnEdge
        Band
        BandEdge
        RowCell
        RowIndicator
        ColumnButton
    End Enum

    Public Class BandedGridHitInfo
        Inherits GridHitInfo
        Public Property Band As DevExpress.XtraGrid.Views.BandedGrid.GridBand
        Public Shadows Property HitTest As BandedGridHitTest
        Public Sub New()
        End Sub
        Friend Sub New(g As GridHitInfo)
            MyBase.HitTest = g.HitTest
            RowHandle = g.RowHandle : MyBase.Column = g.Column : HitPoint = g.HitPoint : View = g.View
            Dim n As BandedGridHitTest
            ' The hit test is carried over by name, so Band and BandEdge never arise here, and
            ' EmptyRow, which has no banded counterpart, becomes None; DevExpress reports Band,
            ' with that band, when the point is over a band header.
            HitTest = If([Enum].TryParse(g.HitTest.ToString(), n), n, BandedGridHitTest.None)
            Dim bc = TryCast(g.Column, DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn)
            If bc IsNot Nothing Then Band = bc.OwnerBand
        End Sub
        Public Shadows ReadOnly Property Column As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
            Get
                Return TryCast(MyBase.Column, DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn)
            End Get
        End Property
    End Class
End Namespace
