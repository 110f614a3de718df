' Extends the DevExpress grid view with read-only cell multi-selection, optional row numbers,
' footers for every expanded group, and special handling of dates and Guids in display and copy.
' Each selection change passes through IsSelectionContiguous, which combines row and column
' summaries and falls back to the focused cell when the rows cover different column spans.
' AutoFormatColumns gives DateTime columns the "g" format, which CustomColumnDisplayText then
' shortens for midnight values, and its best-fit raises LayoutWasModifiedByUser. The shared
' ToWhereClause turns a filter criteria tree into SQL Server WHERE text, and OurGridLocalizer,
' installed globally by the constructor, replaces two captions.
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.Handler
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo


Namespace ACCTivateApp.ACCTivate
Public Class OurGridView
	Inherits GridView

	Public Sub New(ByVal ownerGrid As DevExpress.XtraGrid.GridControl)
		MyBase.New(ownerGrid)

		' GridLocalizer.Active is shared by every grid in the process, so it is replaced only when
		' it is missing or of another type; later views keep the instance already installed.
		If DevExpress.XtraGrid.Localization.GridLocalizer.Active Is Nothing OrElse Not (TypeOf DevExpress.XtraGrid.Localization.GridLocalizer.Active Is OurGridLocalizer) Then
			DevExpress.XtraGrid.Localization.GridLocalizer.Active = New OurGridLocalizer()
		End If
		OptionsView.ColumnAutoWidth = False		' 12/07/2006.  Use schema to setting of AutoWidth was causing too many issue.
		OptionsBehavior.Editable = False
		OptionsSelection.MultiSelect = True
		OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect
		OptionsSelection.EnableAppearanceFocusedCell = False		' 09/23/2007.  Disable focus as a means to eliminate the ugly dashed line on active objects. 
		OptionsPrint.AutoWidth = False		' Must set this value to prevent a small value from being stored in the layout file. 

		' 02/13/2011.  Expenses are showing total for each type. This is nice, but there is no empty first group.
		OptionsView.GroupFooterShowMode = GroupFooterShowMode.VisibleIfExpanded
		' Sets the backing flag that IsExistAnyRowFooterCell checks; together with
		' VisibleIfExpanded it gives every expanded group a footer even when it has no summary
		' cells.
		ShowEmptyGroupFooter = True
		'12/27/2014.	Allow change to currency.
		OptionsMenu.ShowGroupSummaryEditorItem = True

		WellFormedSelectionsOnly = True							'04/06/2011.  We are retaining the restriction to prevent partial rows. 
	End Sub

	''' <summary>
	''' Whenever the empty-footer flag is on and footers show for expanded groups, this reports
	''' footer cells for any rowHandle; otherwise the base view decides.
	''' </summary>
	Public Overrides Function IsExistAnyRowFooterCell(ByVal rowHandle As Integer) As Boolean
		If m_ShowEmptyGroupFooter AndAlso OptionsView.GroupFooterShowMode = GroupFooterShowMode.VisibleIfExpanded Then
			Return True
		End If
		Return MyBase.IsExistAnyRowFooterCell(rowHandle)
	End Function


	Public Event LayoutWasModifiedByUser()		'01/10/2013.  Provide a custom event. The BestFit occurs after column drag.  The standard events are messy. 
	Private m_ShowRowNumber As Boolean
	Private m_ShowEmptyGroupFooter As Boolean		'02/13/2011.  Needs to be public so that module can set it. 
	''' <summary>
	''' When True, View_SelectionChanged collapses any cell selection that fails
	''' IsSelectionContiguous; the constructor turns it on.
	''' </summary>
	Private m_WellFormedSelectionsOnly As Boolean	'04/06/2011.  Allow well-formed selections to be not enforced.  Setting property to false allowed Currency symbol to be set. 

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
		Set(ByVal value As Boolean)
			m_WellFormedSelectionsOnly = value
		End Set
	End Property

	Public Property ShowRowNumber() As Boolean
		Get
			Return m_ShowRowNumber
		End Get
		Set(ByVal value As Boolean)
			m_ShowRowNumber = value
			Invalidate()
		End Set
	End Property

	''' <summary>
	''' Maps directly onto OptionsView.ShowIndicator; the numbers from ShowRowNumber are drawn in
	''' this indicator column, so they show only while it is visible.
	''' </summary>
	Public Property ShowRowIndicator() As Boolean
		Get
			Return OptionsView.ShowIndicator
		End Get
		Set(ByVal value As Boolean)
			OptionsView.ShowIndicator = value
		End Set
	End Property

	'05/12/2008.  The system is unable to detect a single-cell selection.  We need to detect this case when doing a cut-and-paste so that rows are not added or deleted. 
	Private Class SelectSummary
		''' <summary>
		''' Min and Max hold the smallest and largest value seen, and Contiguous is True only when
		''' Max - Min equals the element count minus one; an empty input leaves 0, 0 and False.
		''' </summary>
		Public Min As Integer
		Public Max As Integer
		Public Contiguous As Boolean
	End Class

	Private Const THEME_SELECTEDBACKCOLOR As Integer = 4103125
	''' <summary>
	''' Judges gaps by the columns' on-screen VisibleIndex. Indices 2, 4, 3 give Min 2 and Max 4,
	''' and 4 - 2 = 2 = UBound, so they are contiguous; 2 and 4 give 2 against UBound 1 and are not.
	''' Duplicates also fail: 2, 2, 3 span 1 while UBound is 2.
	''' </summary>
	Private Shared Function GetCellSelectSummary(ByVal SelectedCells() As GridColumn) As SelectSummary
		Dim Result As New SelectSummary()
		If UBound(SelectedCells) = -1 Then
			Return Result
		End If

		Dim I As Integer
		Result.Min = SelectedCells(0).VisibleIndex
		Result.Max = Result.Min
		For I = 1 To UBound(SelectedCells)
			Result.Min = Math.Min(Result.Min, SelectedCells(I).VisibleIndex)
			Result.Max = Math.Max(Result.Max, SelectedCells(I).VisibleIndex)
		Next
		If (Result.Max - Result.Min) = UBound(SelectedCells) Then
			Result.Contiguous = True
		End If
		Return Result
	End Function

	''' <summary>
	''' Same span test applied to row handles: rows 7, 9, 8 span 2 with UBound 2 and pass, while 7
	''' and 9 alone do not.
	''' </summary>
	Private Shared Function GetRowSelectSummary(ByVal SelectedRows() As Integer) As SelectSummary
		Dim Result As New SelectSummary()
		If UBound(SelectedRows) = -1 Then
			Return Result
		End If

		Dim I As Integer
		Result.Min = SelectedRows(0)
		Result.Max = Result.Min
		For I = 1 To UBound(SelectedRows)
			Result.Min = Math.Min(Result.Min, SelectedRows(I))
			Result.Max = Math.Max(Result.Max, SelectedRows(I))
		Next
		If (Result.Max - Result.Min) = UBound(SelectedRows) Then
			Result.Contiguous = True
		End If
		Return Result
	End Function

	''' <summary>
	''' Keeps the non-negative handles in their order; the grid gives group rows and other non-data
	''' rows negative handles, and these have no cells to compare.
	''' </summary>
	Private Shared Function RemoveNegativeNumbers(ByVal Rows() As Integer) As Integer()
		Dim I As Integer
		Dim list As New List(Of Integer)()
		For I = 0 To UBound(Rows)
			If Rows(I) >= 0 Then
				list.Add(Rows(I))
			End If
		Next
		Return list.ToArray()
	End Function

	''' <summary>
	''' With no data rows selected the result is True, and with the single-row allowance one row
	''' passes whatever its cells. Otherwise the first row's columns must form one unbroken run, and
	''' every other row must select exactly that run: rows 0 and 1 both on columns 1–3 pass, but if
	''' row 1 covers only columns 1–2 its Max of 2 differs from 3 and the check fails. A row with no
	''' selected cells has Contiguous False and fails as well.
	''' </summary>
	Private Shared Function IsSelectionContiguous(ByVal View As GridView, ByVal AllowRowSelectionDiscontinuities As Boolean, ByVal AllowSingleRowColumnSelectionDiscontinuities As Boolean) As Boolean
		Dim Rows() As Integer = RemoveNegativeNumbers(View.GetSelectedRows())
		If UBound(Rows) >= 0 Then
			If AllowSingleRowColumnSelectionDiscontinuities AndAlso Rows.Length = 1 Then
				Return True
			End If
			If Not AllowRowSelectionDiscontinuities Then
				Dim RowSummary As SelectSummary = GetRowSelectSummary(Rows)
				If Not RowSummary.Contiguous Then
					Return False
				End If
			End If
			Dim CellSummary As SelectSummary = GetCellSelectSummary(View.GetSelectedCells(Rows(0)))
			If Not CellSummary.Contiguous Then
				Return False
			End If

			Dim I As Integer
			For I = 1 To UBound(Rows)
				Dim RowCellSummary As SelectSummary = GetCellSelectSummary(View.GetSelectedCells(Rows(I)))

				If Not RowCellSummary.Contiguous OrElse Not (RowCellSummary.Min = CellSummary.Min) OrElse Not (RowCellSummary.Max = CellSummary.Max) Then
					Return False
				End If
			Next
		End If
		Return True
	End Function

	''' <summary>
	''' Sums each selected row's cell count and returns StopAfter as soon as the total reaches it.
	''' Rows with 1 and 3 cells and StopAfter 2 give 1, then 4, and return 2; the default of -1
	''' turns the early exit off.
	''' </summary>
	Public Function GetSelectedCellCount(Optional ByVal StopAfter As Integer = -1) As Integer
		' 04/13/2016.  Add StopAfter so that copy operation does not loop through all rows.
		Dim Rows() As Integer = GetSelectedRows()
		Dim Count As Integer
		Dim I As Integer
		For I = 0 To UBound(Rows)
			Count += GetSelectedCells(Rows(I)).Length
			If StopAfter >= 0 AndAlso Count >= StopAfter Then
				Return StopAfter
			End If
		Next
		Return Count
	End Function

	'05/11/2016.  Show time portion of datetime field. 
	Private Sub OurGridView_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles MyBase.CustomColumnDisplayText
		' Applies only to columns formatted "g", which AutoFormatColumns assigns to DateTime
		' columns. A value at exactly midnight shows only the short date ("d"), and any other time
		' shows the short date and time.
		If e.Column.DisplayFormat.FormatString = "g" Then
			If TypeOf e.Value Is DateTime Then
				If CDate(e.Value).Date = CDate(e.Value) Then
					e.DisplayText = CDate(e.Value).ToString("d")
				Else
					e.DisplayText = CDate(e.Value).ToString("g")
				End If
			End If
		End If
	End Sub

	Private Sub OurGridView_CustomDrawRowIndicator(ByVal sender As Object, ByVal e As RowIndicatorCustomDrawEventArgs) Handles MyBase.CustomDrawRowIndicator
		Dim view As GridView = DirectCast(sender, GridView)
		' Only data rows are numbered, since negative handles are skipped; the text is the handle
		' plus one, so handle 0 shows "1", and ImageIndex -1 removes the indicator image for that
		' row.
		If m_ShowRowNumber AndAlso e.Info.IsRowIndicator AndAlso e.RowHandle >= 0 Then
			e.Info.DisplayText = (e.RowHandle + 1).ToString()
			e.Info.ImageIndex = -1
		End If
	End Sub
	
	'04/13/2016.  Prevent empty cells from being included in a selection.  In muli-column layout, it confuses the user.
	Private Sub View_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles MyBase.SelectionChanged
		' IsSelectionContiguous is called with both allowances True, so gaps between rows and any
		' single-row selection are accepted. A multi-row selection whose rows cover different
		' column runs is replaced by the focused cell alone, and if this event fires again that
		' single cell passes.
		If OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect Then
			If WellFormedSelectionsOnly AndAlso Not IsSelectionContiguous(DirectCast(sender, GridView), True, True) Then
				ClearSelection()
				SelectCell(Me.FocusedRowHandle, Me.FocusedColumn)
			End If
		End If
	End Sub
	
	'05/03/2016.  Use MouseDown instead of GotFocus as a simpler solution.
	Private Sub View_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
		' A click on the column button in the header corner selects every cell; other clicks keep
		' the default handling.
		If Me.CalcHitInfo(e.Location).HitTest = GridHitTest.ColumnButton Then
			Me.SelectAll()
		End If
	End Sub

	'04/11/2016.  Fix a copy-to-clipboard problem with Guid columns in all grids. 
	Public Overrides Sub CopyToClipboard()
		' GetSelectedCellCount(2) returns 2 for two or more cells, so this branch runs only for
		' exactly one. The focused value is copied as text, with a Guid written in "B" form (hex
		' groups inside braces); larger selections use the base copy.
		If GetSelectedCellCount(2) = 1 Then
			Dim sClipboard As String
			' 09/01/2013.  So that we can edit wf, convert to string using B format. 
			' 01/31/2012.  FocusedValue property was introduced with DevEx 11.2. It works with grouping. 
			If TypeOf (Me.FocusedValue) Is System.Guid Then
				Dim gFocused As System.Guid = DirectCast(Me.FocusedValue, System.Guid)
				sClipboard = gFocused.ToString("B")
			Else
				sClipboard = Me.FocusedValue.ToString()
			End If
			Clipboard.SetDataObject(sClipboard)
		Else
			MyBase.CopyToClipboard()
		End If
	End Sub

	''' <summary>
	''' Column widths are best-fitted first, which also raises LayoutWasModifiedByUser, and then
	''' each column is styled by its DataTable type. Columns missing from the table, "__RowCount"
	''' and Guid columns are hidden. Integer, Decimal, Double and Single are right-aligned, with "0"
	''' for Integer and "0.00" for the others, so 3.456 shows as 3.46; DateTime gets "g", Boolean is
	''' centred and other types are left-aligned.
	''' </summary>
	Public Sub AutoFormatColumns(ByVal Table As DataTable)
		' 12/07/2006.  Use schema to setting of AutoWidth was causing too many issue.
		BestFitColumns()
		For Each col As GridColumn In Columns
			If Table.Columns(col.FieldName) IsNot Nothing Then
				Dim typ As System.Type = Table.Columns(col.FieldName).DataType
				' 12/07/2006.  __RowCount breaks the data view. 
				If col.FieldName = "__RowCount" Then
					col.Visible = False
				ElseIf typ Is GetType(Guid) Then
					col.Visible = False
				ElseIf typ Is GetType(Decimal) OrElse typ Is GetType(Integer) OrElse typ Is GetType(Double) OrElse typ Is GetType(Single) Then
					col.DisplayFormat.FormatType = FormatType.Numeric
					If typ Is GetType(Integer) Then
						col.DisplayFormat.FormatString = "0"
					Else
						col.DisplayFormat.FormatString = "0.00"
					End If
					col.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Far
					col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far
				ElseIf typ Is GetType(DateTime) Then
					col.DisplayFormat.FormatType = FormatType.Custom
					col.DisplayFormat.FormatString = "g"
					col.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Near
					col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Near
				ElseIf typ Is GetType(Boolean) Then
					col.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
					col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
				Else
					col.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Near
					col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Near
				End If
			Else
				col.Visible = False
			End If
		Next
	End Sub

	' 09/04/2010.  This function was previously in the SummaryGrid. 
	Public Shared Function ToWhereClause(ByVal Criteria As CriteriaOperator, Optional ByVal PivotFields As DevExpress.XtraPivotGrid.PivotGridFieldCollection = Nothing, Optional ByVal Schema As DataTable = Nothing) As String
		' Builds the text recursively, passing PivotFields and Schema down so that property leaves
		' can be mapped to SQL columns. Node shapes it does not build itself go to
		' CriteriaToWhereClauseHelper.GetMsSqlWhere, and a null criteria yields "".
		Dim sWhereClause As String = ""
		If TypeOf Criteria Is BinaryOperator Then
			Dim opBinary As BinaryOperator = DirectCast(Criteria, BinaryOperator)
			' Emits "left op right" with single spaces and no parentheses of its own.
			sWhereClause = ToWhereClause(opBinary.LeftOperand, PivotFields, Schema) & " "
			Select Case opBinary.OperatorType
				Case BinaryOperatorType.Less
					sWhereClause = sWhereClause & "<"
				Case BinaryOperatorType.LessOrEqual
					sWhereClause = sWhereClause & "<="
				Case BinaryOperatorType.Greater
					sWhereClause = sWhereClause & ">"
				Case BinaryOperatorType.GreaterOrEqual
					sWhereClause = sWhereClause & ">="
				Case BinaryOperatorType.Equal
					sWhereClause = sWhereClause & "="
				Case BinaryOperatorType.NotEqual
					sWhereClause = sWhereClause & "<>"
				Case BinaryOperatorType.Like
					sWhereClause = sWhereClause & "LIKE"
				Case BinaryOperatorType.Plus
					sWhereClause = sWhereClause & "+"
				Case BinaryOperatorType.Minus
					sWhereClause = sWhereClause & "-"
				Case BinaryOperatorType.Multiply
					sWhereClause = sWhereClause & "*"
				Case BinaryOperatorType.Divide
					sWhereClause = sWhereClause & "/"
				Case BinaryOperatorType.Modulo
					sWhereClause = sWhereClause & "%"
				Case BinaryOperatorType.BitwiseAnd
					sWhereClause = sWhereClause & "&"
				Case BinaryOperatorType.BitwiseOr
					sWhereClause = sWhereClause & "|"
				Case BinaryOperatorType.BitwiseXor
					sWhereClause = sWhereClause & "^"
			End Select
			sWhereClause = sWhereClause & " " & ToWhereClause(opBinary.RightOperand, PivotFields, Schema)
		ElseIf TypeOf Criteria Is FunctionOperator Then
			Dim opFunction As FunctionOperator = DirectCast(Criteria, FunctionOperator)
			Select Case opFunction.OperatorType
				'02/22/2009.  Generate a more efficient where clause for StartsWith. 
				Case FunctionOperatorType.StartsWith
					' A string prefix becomes a Unicode LIKE literal ending in % with the caret
					' declared as escape character; a null prefix becomes "1 = 0", which matches
					' no rows. Other operand shapes keep the flag True and fall back to the
					' library's translation of the whole function.
					Dim bHandledUsingBuiltInFunction As Boolean = True
					If TypeOf opFunction.Operands(1) Is OperandValue Then
						Dim val As OperandValue = DirectCast(opFunction.Operands(1), OperandValue)
						If TypeOf val.Value Is String Then
							sWhereClause = ToWhereClause(opFunction.Operands(0), PivotFields, Schema) & " LIKE N'" & Common.PrepLIKEStringEscape(CStr(val.Value)) & "%' ESCAPE '^'"
							bHandledUsingBuiltInFunction = False
						ElseIf val.Value Is Nothing Then
							sWhereClause = "1 = 0"
							bHandledUsingBuiltInFunction = False
						End If
					ElseIf TypeOf opFunction.Operands(1) Is ConstantValue Then
						Dim val As ConstantValue = DirectCast(opFunction.Operands(1), ConstantValue)
						If TypeOf val.Value Is String Then
							sWhereClause = ToWhereClause(opFunction.Operands(0), PivotFields, Schema) & " LIKE N'" & Common.PrepLIKEStringEscape(CStr(val.Value)) & "%' ESCAPE '^'"
							bHandledUsingBuiltInFunction = False
						ElseIf val.Value Is Nothing Then
							sWhereClause = "1 = 0"
							bHandledUsingBuiltInFunction = False
						End If
					End If
					If bHandledUsingBuiltInFunction Then
						sWhereClause = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
					End If
				Case Else
					sWhereClause = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
			End Select
		ElseIf TypeOf Criteria Is GroupOperator Then
			Dim opGroup As GroupOperator = DirectCast(Criteria, GroupOperator)
			sWhereClause = ""
			' Operands are joined by the enum name of the group type. A child group is put in
			' parentheses only when its type differs from its parent's: And[a, Or[b, c]] gives "a
			' And (b Or c)", while And[a, And[b, c]] gives "a And b And c".
			For i As Integer = 0 To opGroup.Operands.Count - 1
				If i <> 0 Then
					sWhereClause = sWhereClause & " " & opGroup.OperatorType.ToString() & " "
				End If
				Dim bEnclose As Boolean = TypeOf opGroup.Operands(i) Is GroupOperator AndAlso Not DirectCast(opGroup.Operands(i), GroupOperator).OperatorType = opGroup.OperatorType
				sWhereClause = sWhereClause & (If(bEnclose, "(", "")) & ToWhereClause(opGroup.Operands(i), PivotFields, Schema) & (If(bEnclose, ")", ""))
			Next
		ElseIf TypeOf Criteria Is UnaryOperator Then
			Dim opUnary As UnaryOperator = DirectCast(Criteria, UnaryOperator)
			Select Case opUnary.OperatorType
				Case UnaryOperatorType.Not
					sWhereClause = opUnary.OperatorType.ToString() & " (" & ToWhereClause(opUnary.Operand, PivotFields, Schema) & ")"
				Case UnaryOperatorType.IsNull
					sWhereClause = "(" & ToWhereClause(opUnary.Operand, PivotFields, Schema) & ") IS NULL"
				Case Else
					sWhereClause = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
			End Select
		ElseIf TypeOf Criteria Is ConstantValue Then
			sWhereClause = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
		ElseIf TypeOf Criteria Is OperandValue Then
			sWhereClause = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
		ElseIf TypeOf Criteria Is BetweenOperator Then
			Dim opBetween As BetweenOperator = DirectCast(Criteria, BetweenOperator)
			' Between becomes two inclusive comparisons, translating the test expression twice:
			' Between(x, 1, 5) gives "(x >= 1) AND (x <= 5)".
			sWhereClause = "(" & ToWhereClause(opBetween.TestExpression, PivotFields, Schema) & " >= " & ToWhereClause(opBetween.BeginExpression, PivotFields, Schema) & ")"
			sWhereClause = sWhereClause & " AND (" & ToWhereClause(opBetween.TestExpression, PivotFields, Schema) & " <= " & ToWhereClause(opBetween.EndExpression, PivotFields, Schema) & ")"
		ElseIf TypeOf Criteria Is InOperator Then
			Dim opIN As InOperator = DirectCast(Criteria, InOperator)
			' Each item gets ", " after it and the last two characters are trimmed: items 1 and 2
			' give "x IN (1, 2)". An empty list gives "x IN ()".
			sWhereClause = ToWhereClause(opIN.LeftOperand, PivotFields, Schema) & " IN ("
			If opIN.Operands.Count > 0 Then
				For Each Op As CriteriaOperator In opIN.Operands
					sWhereClause = sWhereClause & ToWhereClause(Op, PivotFields, Schema) & ", "
				Next
				sWhereClause = sWhereClause.Substring(0, Len(sWhereClause) - 2)
			End If
			sWhereClause = sWhereClause & ")"
		ElseIf Criteria Is Nothing Then
			sWhereClause = ""
		Else
			Dim fOperand As OperandProperty
			Dim fld As DevExpress.XtraPivotGrid.PivotGridField

			' PivotFields wins when both lookups are given. An unmatched name becomes the SQL
			' literal NULL, and both branches return at once.
			If TypeOf Criteria Is OperandProperty AndAlso PivotFields IsNot Nothing Then
				fOperand = DirectCast(Criteria, OperandProperty)
				fld = FindPivotGridField(PivotFields, fOperand.PropertyName)
				If fld IsNot Nothing Then
					Return SummaryGrid.PivotGridFieldToSqlField(fld, Schema, False, False)
				Else
					Return "NULL"
				End If
			ElseIf TypeOf Criteria Is OperandProperty AndAlso Schema IsNot Nothing Then
				Dim fldData As DataColumn = Nothing
				fOperand = DirectCast(Criteria, OperandProperty)
				' The name is emitted in brackets using the schema's own ColumnName spelling.
				If Schema.Columns.Contains(fOperand.PropertyName) Then
					fldData = Schema.Columns(fOperand.PropertyName)
				End If
				If fldData IsNot Nothing Then
					Return "[" & fldData.ColumnName & "]"
				Else
					Return "NULL"
				End If
			Else
				sWhereClause = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
			End If
		End If
		Return sWhereClause
	End Function

	''' <summary>
	''' Matches on the field's Name, not its FieldName; the first match wins, and Nothing is
	''' returned when none matches.
	''' </summary>
	Private Shared Function FindPivotGridField(PivotFields As DevExpress.XtraPivotGrid.PivotGridFieldCollection, PivotFieldName As String) As DevExpress.XtraPivotGrid.PivotGridField
		For Each fld As DevExpress.XtraPivotGrid.PivotGridField In PivotFields
			If fld.Name = PivotFieldName Then
				Return fld
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Raises the event after the base has resized the columns, so handlers see the new widths.
	''' </summary>
	Public Overrides Sub BestFitColumns()
		MyBase.BestFitColumns()
		RaiseEvent LayoutWasModifiedByUser()
	End Sub

	' 12/20/2010.  The BestFitColumns will move the cell, so handle detect and adjust for a row change after CloseEditor/UpdateCurrentRow. 
	Public Shared Sub CloseEditorAndUpdateCurrentRow(ByVal View As DevExpress.XtraGrid.Views.Grid.GridView)
		' The row count is compared before and after the commit, because committing can add a row,
		' and only then is the pending mouse-down target corrected.
		Dim nRowCount As Integer = View.RowCount

		View.CloseEditor()
		View.UpdateCurrentRow()

		If View.RowCount <> nRowCount Then
			' In order to correct the mouse-down point, we need an evil reflection in order to force an update. 
			Dim pGridView As System.Type = GetType(GridView)
			' Handler is non-public, so it is read through reflection, and DeclaredOnly requires
			' it to be declared on GridView itself; its DownPointHitInfo holds the row under the
			' pending press.
			Dim piHandler As System.Reflection.PropertyInfo = pGridView.GetProperty("Handler", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.GetProperty Or System.Reflection.BindingFlags.DeclaredOnly)
			Dim handler As GridHandler = DirectCast(piHandler.GetValue(View), GridHandler)

			' A press on the new item row is retargeted to the last row: with 5 rows before the
			' commit and 6 after, the handle becomes 5.
			If View.IsNewItemRow(handler.DownPointHitInfo.RowHandle) Then
				' The handle is computed from the row count taken after the commit.
				handler.DownPointHitInfo.RowHandle = View.RowCount - 1
			End If
		End If
	End Sub
	
End Class

''' <summary>
''' Installed as GridLocalizer.Active by the OurGridView constructor, so these captions apply to
''' every grid once any OurGridView exists.
''' </summary>
Public Class OurGridLocalizer
	Inherits DevExpress.XtraGrid.Localization.GridLocalizer

	''' <summary>
	''' Replaces the captions for the auto filter row menu item and the find button, and passes
	''' every other id to the base localizer.
	''' </summary>
	Public Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraGrid.Localization.GridStringId) As String
		' 01/10/2013.  Place AutoFilterRow text back to the way it was. 
		' 01/09/2013.  Make find toolbar item without drop-down caption.
		If id = DevExpress.XtraGrid.Localization.GridStringId.MenuColumnAutoFilterRow Then
			Return "Clear Filter Row"
		ElseIf id = DevExpress.XtraGrid.Localization.GridStringId.FindControlFindButton Then
			Return "Find"
		End If
		Return MyBase.GetLocalizedString(id)
	End Function
End Class
End Namespace
