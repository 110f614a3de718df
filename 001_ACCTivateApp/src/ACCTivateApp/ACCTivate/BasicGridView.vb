' Extends the DevExpress grid view with shared defaults. It sets up read-only cell selection
' across several cells, shading on even rows only, group footers that show even when empty, and
' optional 1-based row numbers in the indicator. When WellFormedSelectionsOnly is on,
' SelectionChanged sends the view through IsSelectionContiguous. That check uses
' RemoveNegativeNumbers, GetRowSelectSummary and GetCellSelectSummary, and if it fails the
' selection is reset to the focused cell. CopyToClipboard asks GetSelectedCellCount whether to
' copy one focused value or the whole block. AutoFormatColumns styles each grid column from the
' type of the DataTable column whose name matches its FieldName.
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Data
Imports System.Collections.Generic
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Wrapper for the GridView that allows us to make global changes
''' </summary>
Public Class BasicGridView
    Inherits DevExpress.XtraGrid.Views.Grid.GridView

    ' In the selection range process
    Private Class SelectSummary
        ''' <summary>
        ''' Min and Max hold the smallest and largest index seen. Contiguous is True only when Max
        ''' minus Min equals the item count minus one. For an empty list all three keep their
        ''' defaults: 0, 0 and False.
        ''' </summary>
        Public Min As Integer
        Public Max As Integer
        Public Contiguous As Boolean
    End Class

    ' Locally kept settings
    Private m_ShowRowNumber As Boolean
    ''' <summary>
    ''' Read by IsExistAnyRowFooterCell, and it only has an effect while GroupFooterShowMode is
    ''' VisibleIfExpanded.
    ''' </summary>
    Private m_ShowEmptyGroupFooter As Boolean
    ''' <summary>
    ''' When True, SelectionChanged throws away any selection whose rows do not share one unbroken
    ''' column range.
    ''' </summary>
    Private m_WellFormedSelectionsOnly As Boolean

    Public Sub New(ByVal ownerGrid As DevExpress.XtraGrid.GridControl)

        MyBase.New(ownerGrid)

        ' Persistent BasicGridView defaults
        OptionsView.ColumnAutoWidth = False
        OptionsBehavior.Editable = False
        OptionsSelection.MultiSelect = True
        ' CellSelect lets users pick single cells rather than whole rows. The selection summaries
        ' and GetSelectedCellCount work on those cells.
        OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect
        OptionsSelection.EnableAppearanceFocusedCell = False
        OptionsPrint.AutoWidth = False
        OptionsView.GroupFooterShowMode = GroupFooterShowMode.VisibleIfExpanded
        ' Together with VisibleIfExpanded above, this makes IsExistAnyRowFooterCell report a
        ' footer for every group, so expanded groups show one even with no summaries.
        ShowEmptyGroupFooter = True
        OptionsMenu.ShowGroupSummaryEditorItem = True
        OptionsView.ShowGroupPanel = False
        OptionsMenu.EnableColumnMenu = False


        WellFormedSelectionsOnly = True

        ' Only even rows get the themed background, because odd-row appearance is turned off two
        ' lines below.
        Me.Appearance.EvenRow.BackColor = AcctivateColors.ThemeGridForeColorOdd()
        Me.OptionsView.EnableAppearanceEvenRow = True
        Me.OptionsView.EnableAppearanceOddRow = False

    End Sub

    ''' <summary>
    ''' Returns True for every row handle while both settings hold. Any other footer mode falls back
    ''' to the base view's own answer.
    ''' </summary>
    Public Overrides Function IsExistAnyRowFooterCell(ByVal rowHandle As Integer) As Boolean
        If m_ShowEmptyGroupFooter AndAlso OptionsView.GroupFooterShowMode = GroupFooterShowMode.VisibleIfExpanded Then
            Return True
        Else
            Return MyBase.IsExistAnyRowFooterCell(rowHandle)
        End If
    End Function

    Public Property ShowEmptyGroupFooter() As Boolean
        Get
            Return m_ShowEmptyGroupFooter
        End Get
        Set(ByVal value As Boolean)
            m_ShowEmptyGroupFooter = value
        End Set
    End Property

    Public Property WellFormedSelectionsOnly() As Boolean
        Get
            Return m_WellFormedSelectionsOnly
        End Get
        Set(ByVal Value As Boolean)
            m_WellFormedSelectionsOnly = Value
        End Set
    End Property

    Public Property ShowRowNumber() As Boolean
        Get
            Return m_ShowRowNumber
        End Get
        Set(ByVal value As Boolean)
            m_ShowRowNumber = value
            ' Invalidate repaints the view so the row indicator picks up the new setting at once.
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Get the minimum and maximum cell index for a list of selected cells.
    ''' </summary>
    Private Shared Function GetCellSelectSummary(ByVal SelectedCells As GridColumn()) As SelectSummary
        Dim Summary As New SelectSummary()
        Dim Index As Integer

        ' UBound of an empty array is -1. The empty summary returned here has Contiguous False.
        If UBound(SelectedCells) = -1 Then
            Return Summary
        Else
            ' Cells are compared by VisibleIndex, so columns are judged by their on-screen order
            ' rather than their order in the Columns collection.
            Summary.Min = SelectedCells(0).VisibleIndex
            Summary.Max = Summary.Min

            For Index = 1 To UBound(SelectedCells)
                Summary.Min = Math.Min(Summary.Min, SelectedCells(Index).VisibleIndex)
                Summary.Max = Math.Max(Summary.Max, SelectedCells(Index).VisibleIndex)
            Next
            ' Example: visible indexes 4, 2, 3 give Min 2 and Max 4, and 4 - 2 = 2 = UBound, so
            ' they are contiguous. Indexes 2 and 4 give 2 against a UBound of 1, so they are not.
            If Summary.Max - Summary.Min = UBound(SelectedCells) Then
                Summary.Contiguous = True
            End If

            Return Summary
        End If
    End Function

    ''' <summary>
    ''' Get the minimum and maximum row index for a list of selected rows.
    ''' </summary>
    Private Shared Function GetRowSelectSummary(ByVal SelectedRows As Integer()) As SelectSummary
        Dim Summary As New SelectSummary()
        Dim Index As Integer

        If UBound(SelectedRows) = -1 Then
            Return Summary
        Else
            Summary.Min = SelectedRows(0)
            Summary.Max = Summary.Min

            For Index = 1 To UBound(SelectedRows)
                Summary.Min = Math.Min(Summary.Min, SelectedRows(Index))
                Summary.Max = Math.Max(Summary.Max, SelectedRows(Index))
            Next
            ' Same test on row handles: rows 5, 6, 7 pass because 7 - 5 = 2 = UBound, while rows 5
            ' and 7 fail with 2 against 1.
            If Summary.Max - Summary.Min = UBound(SelectedRows) Then
                Summary.Contiguous = True
            End If

            Return Summary
        End If
    End Function

    ''' <summary>
    ''' Keeps only handles of zero or more, so group rows, which DevExpress gives negative handles,
    ''' are left out of the row and column checks. An empty input gives an empty array.
    ''' </summary>
    Private Shared Function RemoveNegativeNumbers(ByVal Rows As Integer()) As Integer()
        Dim Index As Integer
        Dim Returner As New List(Of Integer)

        For Index = 0 To UBound(Rows)
            If Rows(Index) >= 0 Then Returner.Add(Rows(Index))
        Next

        Return Returner.ToArray
    End Function

    Private Shared Function IsSelectionContiguous(ByVal View As GridView, ByVal AllowRowSelectionDiscontinuities As Boolean, ByVal AllowSingleRowColumnSelectionDiscontinuities As Boolean) As Boolean
        ' Rows are filtered first so that a selected group row cannot fail the check.
        Dim SelectedRows As Integer() = RemoveNegativeNumbers(View.GetSelectedRows())
        Dim RowCellSummary As SelectSummary
        Dim RowIndex As Integer

        If UBound(SelectedRows) >= 0 Then
            ' For selections from 1 row
            If AllowSingleRowColumnSelectionDiscontinuities AndAlso SelectedRows.Length = 1 Then Return True

            If AllowRowSelectionDiscontinuities = False Then
                ' Only consulted when row gaps are not allowed. In that case the selected row
                ' handles must be consecutive.
                If GetRowSelectSummary(SelectedRows).Contiguous = False Then Return False
            End If

            ' The first selected row sets the reference column range, and that range must itself
            ' be unbroken.
            RowCellSummary = GetCellSelectSummary(View.GetSelectedCells(SelectedRows(0)))
            If RowCellSummary.Contiguous = False Then Return False

            ' Verify all rows have the same range as the first
            For RowIndex = 1 To UBound(SelectedRows)
                Dim CheckCellSummary As SelectSummary = GetCellSelectSummary(View.GetSelectedCells(SelectedRows(RowIndex)))

                ' Every later row must be contiguous and match the reference Min and Max. For
                ' example, a reference of columns 1-3 rejects a row holding 1-2 or 2-4.
                If Not (CheckCellSummary.Contiguous AndAlso CheckCellSummary.Min = RowCellSummary.Min) OrElse Not (CheckCellSummary.Max = RowCellSummary.Max) Then Return False
            Next
        End If

        ' No selected data rows at all counts as well formed.
        Return True
    End Function

    ''' <summary>
    ''' A negative StopAfter counts every selected cell. Otherwise the function returns StopAfter as
    ''' soon as the running total reaches it: rows holding 3 and 4 cells with StopAfter 2 return 2
    ''' after the first row. An empty selection returns 0.
    ''' </summary>
    Public Function GetSelectedCellCount(Optional ByVal StopAfter As Integer = -1) As Integer
        Dim Rows As Integer() = Me.GetSelectedRows()
        Dim CellCount As Integer
        Dim Index As Integer

        For Index = 0 To UBound(Rows)
            CellCount = CellCount + Me.GetSelectedCells(Rows(Index)).Length
            If Not StopAfter < 0 AndAlso Not CellCount < StopAfter Then Return StopAfter
        Next

        Return CellCount
    End Function

    Private Sub OurGridView_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles Me.CustomDrawRowIndicator
        Dim SenderView As GridView = CType(sender, GridView)
        ' Data rows have handles from 0 upward, so handle 0 shows as 1. Rows with negative handles
        ' keep their normal indicator.
        If m_ShowRowNumber AndAlso e.Info.IsRowIndicator AndAlso e.RowHandle >= 0 Then
            e.Info.DisplayText = (e.RowHandle + 1).ToString()
            ' An image index of -1 removes the indicator glyph so it does not cover the number.
            e.Info.ImageIndex = -1
        End If
    End Sub


    ''' <summary>
    ''' Verify when a range is selected that we only select groups of cells.
    ''' </summary>
    Private Sub View_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles Me.SelectionChanged
        If WellFormedSelectionsOnly Then
            ' Both row gaps and single-row scatter are allowed here, so only the column range of
            ' each row is tested.
            If IsSelectionContiguous(CType(sender, GridView), True, True) = False Then
                ' Apply given reference range
                ClearSelection()
                SelectCell(FocusedRowHandle, FocusedColumn)
            End If
        End If
    End Sub

    Private Sub View_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        Dim HitInfo As GridHitInfo = CalcHitInfo(e.Location)

        ' A click on a column header selects every cell. When every cell is selected, every row
        ' covers the same visible columns, so the selection check keeps the result.
        If HitInfo.HitTest = GridHitTest.Column Then SelectAll()
    End Sub

    Public Overrides Sub CopyToClipboard()
        ' GetSelectedCellCount(2) stops at 2, so this branch handles zero or one selected cell
        ' without walking a large selection.
        If Not (GetSelectedCellCount(2) > 1) Then
            ' If we have a selected cell with a value, then get the value of the cell.
            If FocusedValue Is Nothing Then Return

            Dim Text As String

            ' Guids are written in braced form, with hyphen-separated groups inside curly braces.
            If TypeOf FocusedValue Is System.Guid Then
                Text = CType(FocusedValue, Guid).ToString("B")
            Else
                Text = FocusedValue.ToString()
            End If

            ' Put the string onto the clipboard.
            Clipboard.SetDataObject(Text)
        Else
            ' Two or more selected cells use the base view's block copy.
            MyBase.CopyToClipboard()
        End If
    End Sub

#Region " Automatic Column Formatting "
    ''' <summary>
    ''' Table must not be Nothing. A grid column whose FieldName is not in Table is hidden, because
    ''' Table.Columns returns Nothing for an unknown name.
    ''' </summary>
    Public Sub AutoFormatColumns(ByVal Table As DataTable)

        BestFitColumns()

        'Formats every column in the grid
        For Each ThisColumn As GridColumn In Columns
            If Not Table.Columns(ThisColumn.FieldName) Is Nothing Then
                Dim ColType As Type = Table.Columns(ThisColumn.FieldName).DataType
                If ThisColumn.FieldName = "__RowCount" Then
                    ThisColumn.Visible = False
                ElseIf ColType Is GetType(System.Guid) Then
                    'Hide primary keys of any table when it is a Guid
                    ThisColumn.Visible = False
                ElseIf ColType Is GetType(Decimal) OrElse ColType Is GetType(Integer) OrElse ColType Is GetType(Double) OrElse ColType Is GetType(Single) Then
                    ThisColumn.DisplayFormat.FormatType = FormatType.Numeric
                    If ColType Is GetType(Integer) Then
                        ThisColumn.DisplayFormat.FormatString = "0"
                    Else
                        ' Non-integer types show two decimals, so 3.5 shows as 3.50 and 2 as 2.00.
                        ' Integers show with no decimals and no group separator, so 12000 shows as
                        ' 12000.
                        ThisColumn.DisplayFormat.FormatString = "0.00"
                    End If

                    ThisColumn.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Far
                    ThisColumn.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far
                ElseIf ColType Is GetType(DateTime) Then
                    'Formats dates
                    ThisColumn.DisplayFormat.FormatType = FormatType.DateTime
                    ' A fixed month/day/year pattern is used whatever the user's culture short
                    ' date pattern is.
                    ThisColumn.DisplayFormat.FormatString = "MM/dd/yyyy"

                    ThisColumn.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Near
                    ThisColumn.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Near
                ElseIf ColType Is GetType(Boolean) Then
                    ThisColumn.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                    ThisColumn.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
                Else
                    'Formats all other columns to align text left
                    ThisColumn.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Near
                    ThisColumn.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Near
                End If
            Else
                'Hides the phantom closing or created by columns from reports to prevent a
                'crash when saving a report to templates that are queried from the
                'database (since they are not queried, the result is no new column)
                ThisColumn.Visible = False
            End If
        Next
    End Sub
#End Region


End Class
End Namespace
