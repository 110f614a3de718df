Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.Data

Namespace ACCTivateApp.ACCTivate
  Public Class OurAdvBandedGridView
    Inherits DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView

    'Our advanced banded grid has:
    '   One column per band
    '   mouse wheel forwarding to its parent scroll bar
    '   column order can't be changed
    '   column sizing can't easily be done with the mouse.
    ' We'll add in column sizing here.

    Protected m_PrevColumnWidths As New Dictionary(Of BandedGridColumn, Integer)
    Protected m_BeginColumnSizing As Boolean

    Protected m_MouseX As Integer
    Protected m_DeltaX As Integer
    ' Set at mouse-up when a drag delta is waiting to be applied by View_ColumnWidthChanged.
    Private m_DeltaPending As Boolean

    Public Sub New()
      MyBase.New()

      ' Any base AdvancedBandedGridView gets setup here.
      ' This is setup further in Bots, Databus plugin, and Mobilepro syncs.

      ' MyBase.New() calls OptionsBehavior.AutoPopulateColumns = true
      OptionsBehavior.AutoPopulateColumns = False
      OptionsCustomization.AllowBandResizing = False
      OptionsCustomization.AllowBandMoving = False
      OptionsCustomization.AllowFilter = False
      OptionsCustomization.AllowQuickHideColumns = False
      OptionsCustomization.AllowGroup = False
      OptionsCustomization.AllowSort = False
      OptionsFind.AllowFindPanel = False
      OptionsMenu.EnableColumnMenu = False
      OptionsNavigation.UseAdvHorzNavigation = False
      OptionsNavigation.UseAdvVertNavigation = False
      ' The focused-row highlight starts off. HighlightRowWhenRowIndicatorIsClicked switches it on
      ' and off.
      OptionsSelection.EnableAppearanceFocusedRow = False

      ' With auto width on, columns fill the view, so growing one column must shrink another. The
      ' handlers below take the width from the right neighbour.
      OptionsView.ColumnAutoWidth = True
      OptionsView.ShowBands = False
      OptionsView.ShowGroupPanel = False

      ' Let's make all grids look better..
      OptionsView.EnableAppearanceEvenRow = True
      Appearance.EvenRow.Options.UseBackColor = True
      Appearance.EvenRow.BackColor = AcctivateColors.ThemeGridForeColorOdd
    End Sub

    ''' <summary>
    ''' True from a mouse-down on a column edge until the next mouse-up.
    ''' </summary>
    Public ReadOnly Property BeginColumnSizing() As Boolean
      Get
        Return m_BeginColumnSizing
      End Get
    End Property

    ' Helper functions for the event handlers to work with m_PrevColumnWidth.
    Protected Sub SaveColumnWidth(ByVal Column As BandedGridColumn)
      ' Insert or update, giving one entry per column object.
      If m_PrevColumnWidths.ContainsKey(Column) Then
        m_PrevColumnWidths.Item(Column) = Column.Width
      Else
        m_PrevColumnWidths.Add(Column, Column.Width)
      End If
    End Sub

    Public Sub SaveColumnWidths()
      For Each c As BandedGridColumn In Columns
        SaveColumnWidth(c)
      Next
    End Sub

    ''' <summary>
    ''' Columns never snapshotted fall back to their current width.
    ''' </summary>
    Protected Function GetPrevColumnWidth(ByVal Column As BandedGridColumn) As Integer
      If m_PrevColumnWidths.ContainsKey(Column) Then
        Return m_PrevColumnWidths.Item(Column)
      ElseIf Column IsNot Nothing Then
        'fall back to current column width
        Return Column.Width
      End If
      Return 0
    End Function

    ' Used for sizing the columns.
    Protected Sub View_MouseDown(Sender As Object, e As Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
      Dim hi As BandedGridHitInfo = CalcHitInfo(e.X, e.Y)
      If hi.HitTest = BandedGridHitTest.ColumnEdge Then
        Dim gi As GridViewInfo = CType(hi.Column.View.GetViewInfo, GridViewInfo)
        Dim ci As DevExpress.XtraGrid.Drawing.GridColumnInfoArgs = gi.ColumnsInfo(hi.Column)
        'the prev column width will be the column width that clicks to the left of the mouse
        SaveColumnWidths()
        m_BeginColumnSizing = True
        ' This reduces to the right edge of the hit column, ci.Bounds.X + ci.Bounds.Width. Without
        ' column info it falls back to the click position.
        m_MouseX = e.X + If(ci IsNot Nothing, (ci.Bounds.X + ci.Bounds.Width - e.X), 0)
      End If
    End Sub

    Protected Sub View_MouseUp(sender As Object, e As Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
      ' m_DeltaX becomes the drop position minus the right edge saved at mouse-down. A positive
      ' value means the column grew.
      If m_BeginColumnSizing Then
        'Normal
        'If the new column width is less then the width of the column
        'the grid stops triggering the column width change when it's grows to the right of the current column.
        'So absorb the cost of the missing triggers.
        m_DeltaX = e.X - m_MouseX
        m_DeltaPending = m_DeltaX <> 0
        m_BeginColumnSizing = False
      End If
    End Sub

    Protected Sub View_ColumnWidthChanged(Sender As Object, e As ColumnEventArgs) Handles MyBase.ColumnWidthChanged
      ' Only the width change that follows a mouse drag is handled, and only once.
      If Not m_DeltaPending Then Exit Sub
      m_DeltaPending = False
      Dim col As BandedGridColumn = CType(e.Column, BandedGridColumn)
      Dim colnext As BandedGridColumn = CType(If(col.VisibleIndex + 1 < VisibleColumns.Count, VisibleColumns(col.VisibleIndex + 1), Nothing), BandedGridColumn)
      ' Only the next visible column in the same band gives or takes width. The last visible
      ' column of a band is left as the grid sized it.
      If colnext IsNot Nothing AndAlso col.OwnerBand Is colnext.OwnerBand Then
        'It might be a touch faster to disable layout and add the width changes back
        'once we are finished. We'll try the normal way first.
        Dim colNextDelta As Integer = Math.Max(-m_DeltaX, colnext.MinWidth - colnext.Width)
        colNextDelta = Math.Min(colNextDelta, GetPrevColumnWidth(col) - col.MinWidth)
        colnext.Width += colNextDelta
        ' This uses the width saved at mouse-down, not the width the grid just applied, so the
        ' pair's combined width stays the same.
        col.Width = GetPrevColumnWidth(col) - colNextDelta
        ' Record the new widths
        SaveColumnWidth(col)
        SaveColumnWidth(colnext)
      End If
    End Sub

    'Serialization 

    Public Shared Function ToXML(View As AdvBandedGridView, Optional WidthScaler As Func(Of Integer, Integer) = Nothing) As XDocument
      Dim xdoc As XDocument 'xml Document
      Dim xgrid As XElement 'xml grid group
      Dim xband As XElement 'xml band
      Dim xrow As XElement 'xml row
      Dim xcolumn As XElement 'xml column join options
      Dim xsort As XElement 'xml sort

      xdoc = New XDocument(New XDeclaration("1.0", Nothing, Nothing))
      xdoc.Add(New XElement(XName.Get("Grid")))
      'Grab the top level grid element.
      xgrid = xdoc.Elements(XName.Get("Grid")).First

      'Banded Grid is the only grid that is unique enough to support 
      'multiple rows per band. Heck, let's just support multiple rows
      'in all grids. It'll have to be implemented twice, once in the 
      'simple grids and once in the banded grid.

      'Add the default width scaler.
      'Used to convert widths from one dpi to another.
      If WidthScaler Is Nothing Then WidthScaler = Function(X) X
      ' Each band writes its rows into its own Band element.
      For Each band As GridBand In CType(View, BandedGridView).Bands
        xband = New XElement(XName.Get("Band"))
        Dim bandColumns As IOrderedEnumerable(Of BandedGridColumn) = band.Columns.Cast(Of BandedGridColumn).OrderBy(Function(Column) Column.VisibleIndex)
        Dim rowIndex As Integer = 0
        Dim prevColumnWidth As Integer = 0
        xrow = New XElement(XName.Get("Row"))
        For Each col As BandedGridColumn In bandColumns
          ' The running width restarts at each row, so each row's widths sum to that row's own
          ' scaled total.
          If col.RowIndex <> rowIndex Then
            xband.Add(xrow)
            xrow = New XElement(XName.Get("Row"))
            rowIndex = col.RowIndex
            prevColumnWidth = 0
          End If
          'Widths are saved as a percent of the grid width so we can restore just the column
          'widths and have them adjust to a grid width change.
          Dim columnWidth As Integer
          If col.Visible Then
            'Visible columns contribute to the total amount they would be shown at,
            'invisible columns do not.
            Dim currColumnWidth As Integer = prevColumnWidth
            prevColumnWidth += col.Width
            ' Scaling the running total rather than each width keeps rounding from piling up. With
            ' a scaler of x * 3 \ 2, widths 25 and 25 save as 37 and 38, so they sum to the scaled
            ' total of 75 rather than 74.
            columnWidth = WidthScaler(prevColumnWidth) - WidthScaler(currColumnWidth)
          Else
            ' Hidden columns stay out of the running total and are scaled on their own.
            columnWidth = WidthScaler(col.Width)
          End If
          xcolumn = New XElement(XName.Get("Column"),
            New XElement(XName.Get("FieldName"), col.FieldName),
            New XElement(XName.Get("Width"), columnWidth),
            New XElement(XName.Get("Visible"), col.VisibleIndex >= 0))
          xrow.Add(xcolumn)
        Next
        xband.Add(xrow)
        xgrid.Add(xband)
      Next

      'Add the sort XML.
      xsort = New XElement(XName.Get("Sort"))
      For Each s As GridColumnSortInfo In View.SortInfo
        xcolumn = New XElement(XName.Get("Column"),
          New XElement(XName.Get("FieldName"), s.Column.FieldName),
          New XElement(XName.Get("SortOrder"), s.SortOrder.ToString))
        xsort.Add(xcolumn)
      Next
      xgrid.Add(xsort)
      Return xdoc
    End Function

    Public Shared Sub FromXml(View As AdvBandedGridView, Definition As XDocument, Optional WidthScaler As Func(Of Integer, Integer) = Nothing)
      Dim widths As New List(Of Integer)
      Dim columns As New List(Of BandedGridColumn)

      'Add the default width scaler.
      'Used to convert widths from one dpi to another.
      If WidthScaler Is Nothing Then WidthScaler = Function(X) X

      ' All changes are batched in one update. Finally guarantees EndUpdate even when the XML
      ' fails to parse.
      View.BeginUpdate()
      Try
        'Add a column lookup table. We'll need this to link the xml widths to
        'the grid columns.
        Dim columnTable As New Dictionary(Of String, BandedGridColumn)
        For Each band As GridBand In DirectCast(View, BandedGridView).Bands
          For Each column As BandedGridColumn In band.Columns
            ' Only the first column with a given FieldName is mapped. Later duplicates are never
            ' placed from the XML and stay hidden.
            If Not columnTable.ContainsKey(column.FieldName) Then
              columnTable.Add(column.FieldName, column)
            End If
          Next
        Next
        'Override Taxable with the new TaxCode field.
        If columnTable.ContainsKey("Taxable") AndAlso Not columnTable.ContainsKey("TaxCode") Then
          ' Each alias is added only when the other name is missing. A layout saved under either
          ' name finds the same column, and the second block cannot overwrite the first.
          columnTable.Add("TaxCode", columnTable("Taxable"))
        End If
        'Convert from TaxCode to the old Taxable field.
        If columnTable.ContainsKey("TaxCode") AndAlso Not columnTable.ContainsKey("Taxable") Then
          columnTable.Add("Taxable", columnTable("TaxCode"))
        End If

        'clear visibility
        For Each band As GridBand In CType(View, BandedGridView).Bands
          For Each c As BandedGridColumn In band.Columns
            ' Columns absent from the XML, or saved as hidden, end up hidden.
            c.Visible = False
          Next
        Next

        'sort
        View.SortInfo.Clear()

        'Build the widths and columns look ups.
        Dim row As Integer = 0
        Dim newColumnPosition As Integer = 0
        For Each band As XElement In Definition.Elements(XName.Get("Grid")).Elements(XName.Get("Band"))
          Dim column As Integer = 0
          Dim columnAdded As Boolean = False
          'Get the column definition.
          For Each xrow As XElement In band.Elements(XName.Get("Row"))
            For Each xcolumn As XElement In xrow.Elements(XName.Get("Column"))
              'Get the colum name, width, and visibility.
              Dim fieldName As String = xcolumn.<FieldName>.Value
              Dim width As Integer = Common.CInt2(xcolumn.<Width>.Value, 0).Value
              Dim visible As String = xcolumn.<Visible>.Value
              Dim boolVisible As Boolean = Common.CBoolean(visible, False, False)
              If columnTable.ContainsKey(fieldName) Then
                Dim col As BandedGridColumn = columnTable(fieldName)
                ' Each Band element maps to the view band at the same index. ToXML writes
                ' one Band element per view band.
                col.OwnerBand = View.Bands(row)
                If boolVisible Then
                  columns.Add(col)
                  widths.Add(width)
                  col.Visible = True
                  ' The second argument is the row within the band and the third is the position.
                  ' newColumnPosition keeps counting across rows.
                  View.SetColumnPosition(col, column, newColumnPosition)
                  newColumnPosition += 1
                  columnAdded = True
                End If
              End If
            Next
            ' Until a visible column has been placed in this band, rows do not advance the row
            ' counter.
            If columnAdded Then column += 1
          Next
          row += 1
        Next

        'Let's set the column widths here, columns must be visible before setting their widths.
        SetColumnWidths(View, columns, widths, WidthScaler)

        'sort
        For Each s As XElement In Definition.Elements(XName.Get("Grid")).Elements(XName.Get("Sort")).Elements(XName.Get("Column"))
          Dim fieldname As String = s.<FieldName>.Value
          Dim sOrder As String = s.<SortOrder>.Value
          ' Enum.Parse throws on an unknown or empty order. The Finally still ends the update
          ' before the exception leaves.
          Dim order As ColumnSortOrder = CType([Enum].Parse(GetType(ColumnSortOrder), sOrder), ColumnSortOrder)
          Dim gcol As IEnumerable(Of BandedGridColumn) = View.Columns.Cast(Of BandedGridColumn).Where(Function(Column) Column.FieldName = fieldname)
          ' The sort is skipped when no column, or more than one column, has this field name.
          If gcol.Count = 1 Then
            'Add the sort.
            View.SortInfo.Add(New GridColumnSortInfo(gcol(0), order))
          End If
        Next
      Finally
        View.EndUpdate()
      End Try
    End Sub

    'We'll leave the column widths to this.
    Public Shared Sub SetColumnWidths(View As AdvBandedGridView, Columns As List(Of BandedGridColumn), Widths As List(Of Integer), Optional WidthScaler As Func(Of Integer, Integer) = Nothing)
      Dim Row As Integer = 0
      Dim width As Integer = 0

      If WidthScaler Is Nothing Then WidthScaler = Function(Value As Integer) Value
      'Width set here so column order can get it's own load.
      'Put the columns into widths where visible succeeded.
      'This is used only on layout load.
      If Columns Is Nothing Then
        Columns = New List(Of BandedGridColumn)
        For Each column As BandedGridColumn In CType(View, BandedGridView).Columns
          Columns.Add(column)
        Next
      End If
      ' resize the columns back to the orignal widths.
      Dim i As Integer = 0
      For Each column As BandedGridColumn In Columns
        ' The running width restarts whenever RowIndex changes, matching the per-row totals
        ' written by ToXML.
        If column.RowIndex <> Row Then
          Row = column.RowIndex
          width = 0
        End If
        Dim newWidth As Integer
        If Widths Is Nothing Then
          newWidth = column.Width
        Else
          ' Widths pairs with Columns by position and must have at least as many entries.
          newWidth = Widths(i)
        End If
        Dim PrevWidth As Integer = width
        width += newWidth

        ' Every column is given a width here. Scaling the running total keeps rounding
        ' from accumulating, as in ToXML.
        column.Width = WidthScaler(width) - WidthScaler(PrevWidth)
        i += 1
      Next
    End Sub

    ''' <summary>
    ''' This is controlling the focus of the grid rows. A little confusing, but that's the design of
    ''' the grids and forms. Each grid has it's own design and functions.
    ''' The purpose of this wrapper is to display the highlighted row like the new sense grids do.
    ''' Only not for the whole grid. 
    ''' The issue is that the rows appear normal when they are not focused, 
    ''' when the grids are displayed in a edit form.
    ''' when any cell is details will look highlighted (focused).
    ''' </summary>
    ''' <remarks></remarks>
    Public Class HighlightRowWhenRowIndicatorIsClicked
      Public Sub New(View As AdvBandedGridView)
        Me.View = View
      End Sub

      Public WithEvents View As AdvBandedGridView

      ''' <summary>
      ''' A row click turns the highlight on. Clicking a cell, changing the focused column or
      ''' opening an editor turns it off again.
      ''' </summary>
      Private Sub View_RowClick(sender As Object, e As RowClickEventArgs) Handles View.RowClick
        View.OptionsSelection.EnableAppearanceFocusedRow = True
      End Sub
      Private Sub View_FocusedColumnChanged(sender As Object, e As FocusedColumnChangedEventArgs) Handles View.FocusedColumnChanged
        View.OptionsSelection.EnableAppearanceFocusedRow = False
      End Sub
      Private Sub View_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles View.RowCellClick
        View.OptionsSelection.EnableAppearanceFocusedRow = False
      End Sub
      Private Sub View_ShowingEditor(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles View.ShowingEditor
        View.OptionsSelection.EnableAppearanceFocusedRow = False
      End Sub

    End Class 'HighlightRowWhenRowIndicatorIsClicked
  End Class
End Namespace
