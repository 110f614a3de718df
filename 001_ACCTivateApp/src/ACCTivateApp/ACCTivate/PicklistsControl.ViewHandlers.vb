' Wires the picklist, detail, lot and order grids of this control to a chain of focus, edit and
' keyboard handlers. A focus change on the picklist grid loads the picklist and binds the detail
' and order grids. It then calls the detail focus handler directly, which binds the lot grid and
' calls the lot focus handler the same way. Each step caches its current object in the shared
' fields m_Picklist, m_PicklistDetail and m_PicklistDetailLot, which the other handlers read. Cell
' edits mark the picklist as being picked and raise ModifiedByUser. GridKeyDownHandler gives every
' grid the same Enter, Tab and Ctrl-key behaviour.
Imports ACCTivateApp.ACCTivate.Documents
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
Imports ACCTivateApp.Inventory
Imports DevExpress.XtraGrid.Views.Base

Namespace ACCTivateApp.ACCTivate
Partial Public Class PicklistsControl
	Inherits UserControl

#Region " GUIDPicklist Property Interface "
	''' <summary>
	''' The getter reads the GUID of the cached detail. The setter focuses and scrolls to the first
	''' row whose GUID matches, scanning row handles from 0 to RowCount - 1; if nothing matches,
	''' focus stays where it was.
	''' </summary>
	Private Property GUIDPicklistDetail As Guid?
		Get
			Return Common.ToNullableGuid(PicklistDetail?.GUIDPicklistDetail)
		End Get
		Set(value As Guid?)
			' With no value or no bound data there is nothing to match, so focus is left
			' unchanged.
			If Not value.HasValue OrElse DetailView.DataSource Is Nothing Then Return
			For i As Integer = 0 To DetailView.RowCount - 1
				Dim Row As PicklistDetail = DetailView.GetRow(i)
				If Common.ToGuid(Row.GUIDPicklistDetail).Equals(value.Value) Then
					DetailView.FocusedRowHandle = i
					DetailView.MakeRowVisible(i)
					Exit For
				End If
			Next
		End Set
	End Property
	''' <summary>
	''' Works like the detail GUID property, except that rows GetRow returns as Nothing are skipped
	''' before their GUID is compared.
	''' </summary>
	Private Property GUIDPicklistDetailLot As Guid?
		Get
			Return Common.ToNullableGuid(PicklistDetailLot?.GUIDPicklistDetailLot)
		End Get
		Set(value As Guid?)
			If Not value.HasValue OrElse LotView.DataSource Is Nothing Then Return
			For i As Integer = 0 To LotView.RowCount - 1
				Dim Row As PicklistDetailLot = LotView.GetRow(i)
				If Not Row Is Nothing Then
					If Common.ToGuid(Row.GUIDPicklistDetailLot).Equals(value.Value) Then
						LotView.FocusedRowHandle = i
						LotView.MakeRowVisible(i)
						Exit For
					End If
				End If
			Next
		End Set
	End Property
#End Region
	' Provide access to currently selected order detail
	Public ReadOnly Property GUIDProduct As Guid?
		Get
			' Gives Nothing when no detail row is focused.
			Return Common.ToNullableGuid(PicklistDetail?.GUIDProduct)
		End Get
	End Property

#Region " PicklistView Event Handlers "

	''' <summary>
	''' Hit-tests the click position, so double-clicks on headers or empty space, which give an
	''' invalid row handle, raise nothing. The row is a DataRowView, and its GUIDPicklist value is
	''' resolved through GetPicklist.
	''' </summary>
	Private Sub PicklistView_DoubleClick(sender As Object, e As EventArgs) Handles PicklistView.DoubleClick
		Dim Args As MouseEventArgs = CType(e, MouseEventArgs)
		Dim Info As BandedGridHitInfo = PicklistView.CalcHitInfo(Args.X, Args.Y)
		If PicklistView.IsValidRowHandle(Info.RowHandle) Then
			Dim ItemRow As DataRowView = PicklistView.GetRow(Info.RowHandle)
			If Not ItemRow Is Nothing Then
				Dim GUIDPicklist As Guid = ItemRow("GUIDPicklist")
				RaiseEvent PicklistDoubleClicked(GetPicklist(GUIDPicklist))
			End If
		End If
	End Sub
	''' <summary>
	''' Rebuilds dependent state in a fixed order: picklist, lot table, detail and order grids, then
	''' the location dropdown. With no picklist the dropdown gets the filter "1 = 0", so it lists
	''' nothing; otherwise it is limited to the picklist's warehouse. The detail handler is then
	''' called so the lot grid matches, and the event is raised last.
	''' </summary>
	Private Sub PicklistView_FocusedRowChanged(Sender As Object, e As FocusedRowChangedEventArgs) Handles PicklistView.FocusedRowChanged
		' Show only entries for selected Picklist
		m_Picklist = GetPicklist(GUIDPicklist)

		m_PicklistLots = m_Picklist?.LotTable
		DetailGrid.DataSource = m_Picklist?.Details
		' When no picklist is focused, all three assignments become Nothing, which empties the
		' dependent grids.
		OrderGrid.DataSource = m_Picklist?.Orders

		' Set Location grid dropdown for warehouse
		If Not m_LocationTable Is Nothing Then CType(DetailLocationColumn.ColumnEdit, RepositoryItemGridLookUpEdit).DataSource = New DataView(
		 m_LocationTable, If(m_Picklist Is Nothing, "1 = 0", "GUIDWarehouse = '" & m_Picklist.GUIDWarehouse & "'"),
		 "", DataViewRowState.CurrentRows)

		UpdateUI()

		' Updates lot grid dropdowns and such
		DetailView_FocusedRowChanged(Nothing, Nothing)

		' Await external update
		RaiseEvent PicklistFocusedRowChanged()
	End Sub
#End Region

#Region " DetailView Event Handlers "

	''' <summary>
	''' Any cell edit marks the picklist as being picked. For a non-blank location, the chosen
	''' Description is looked up in the active editor's data table. The user is warned when its
	''' Available quantity is zero or less, but the pick is still allowed.
	''' </summary>
	Private Sub DetailView_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles DetailView.CellValueChanged
		MarkBeingPicked()

		If e.Column Is DetailLocationColumn AndAlso Trim(CStr(e.Value)) <> "" Then
			Dim LookUp As GridLookUpEdit = DetailView.ActiveEditor
			If Not LookUp Is Nothing Then
				Dim Data As DataView = LookUp.Properties.DataSource
				If Not Data Is Nothing Then
					' The description goes through Common.DBQuote before it is placed in the
					' Select filter expression.
					Dim Rows() As DataRow = Data.Table.Select("Description = " _
					 & Common.DBQuote(CStr(e.Value), True))
					' Starts at zero so a location with no matching row also triggers the warning.
					Dim QtyAvailable As Decimal = 0
					If Not Rows Is Nothing AndAlso Rows.Length > 0 _
					 Then QtyAvailable = Common.CDec2(Rows(0)("Available"))
					If QtyAvailable <= 0 Then MsgBox("Product is not currently stocked at that location." _
					& vbNewLine & vbNewLine & "You can pick from there, but doing so may result in negative inventory." _
					& vbNewLine & vbNewLine & "Receive or transfer inventory into the location before completing the " _
					 & "pick to avoid negative inventory.", MsgBoxStyle.Exclamation, Common.ProductName)
				End If
			End If
		End If
		RaiseEvent ModifiedByUser()
	End Sub

	''' <summary>
	''' Shared by the detail and order views. Order# cells are drawn normally, then outlined with a
	''' rectangle centred on the cell so they look like buttons.
	''' </summary>
	Private Sub View_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles DetailView.CustomDrawCell,
	 OrderView.CustomDrawCell
		' Draw Order# cells as buttons for autofill.
		If e.Column Is DetailOrderColumn OrElse e.Column Is OrderIDColumn Then
			' Default drawing runs first so the text and background stay beneath the outline.
			e.DefaultDraw()

			Dim Size As SizeF = e.Cache.CalcTextSize(e.DisplayText, e.Column.AppearanceCell.Font,
			 e.Column.AppearanceCell.GetStringFormat, e.Bounds.Width)
			' Pads the text width by 8 scaled units. For example, if ScaleWidth returns 8,
			' 40-pixel text gives a 48-pixel box, placed (cell width - 48) \ 2 pixels from the
			' cell's left edge.
			Size = New Size(CInt(Size.Width + m_Scaler.ScaleWidth(e.Graphics, 8)), CInt(Size.Height))
			e.Cache.DrawRectangle(e.Appearance.GetForePen(e.Cache), New Rectangle(
			 CInt(e.Bounds.X + (e.Bounds.Width - Size.Width) \ 2), CInt(e.Bounds.Y + (e.Bounds.Height - Size.Height) \ 2),
			 CInt(Size.Width), CInt(Size.Height)))

			' Marking the event handled keeps the grid from drawing the cell again over the
			' outline.
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' Other handlers call this directly with Nothing arguments, so it uses only the view's own
	''' state. An invalid focused handle, such as on an empty grid, caches Nothing. Lot dropdown
	''' data, the lot grid, PicklistOrder, the labels and the lot focus are then refreshed in that
	''' order.
	''' </summary>
	Private Sub DetailView_FocusedRowChanged(Sender As Object, e As FocusedRowChangedEventArgs) Handles DetailView.FocusedRowChanged
		' Get selected item
		m_PicklistDetail = If(DetailView.IsValidRowHandle(DetailView.FocusedRowHandle),
		 CType(DetailView.GetRow(DetailView.FocusedRowHandle), PicklistDetail), Nothing)

		' Update lot dropdown data
		If Not m_DropdownData Is Nothing Then
			m_DropdownData.DetailChanged(m_PicklistDetail)
			CType(LotGridLookupEdit, RepositoryItemGridLookUpEdit).DataSource = m_DropdownData.LotSerialTable
		End If

		' Fill Lot grid with data for the Detail/Product
		LotGrid.DataSource = m_PicklistDetail?.Lots

		' PicklistOrder keeps its previous value when no detail is focused.
		If Not m_PicklistDetail Is Nothing Then PicklistOrder = m_PicklistDetail.Parent.Orders.GetByGUIDOrder(m_PicklistDetail.GUIDOrder)

		' Update labels
		UpdateInfo()
		UpdateRemainingLabel()

		UpdateUI()

		' Updates LotView
		LotView_FocusedRowChanged(Nothing, Nothing)

		' Await external update
		RaiseEvent DetailFocusedRowChanged()
	End Sub
	''' <summary>
	''' On right-click, each menu item is enabled from the lock flag and the focused detail's own
	''' permission before the menu is shown at the cursor.
	''' </summary>
	Private Sub DetailView_MouseUp(Sender As Object, e As MouseEventArgs) Handles DetailView.MouseUp
		If e.Button = MouseButtons.Right Then
			DeleteDetailMenuItem.Enabled = Not m_Locked AndAlso Not PicklistDetail Is Nothing AndAlso PicklistDetail.DeletionAllowed
			SplitMenuItem.Enabled = Not m_Locked AndAlso Not PicklistDetail Is Nothing AndAlso PicklistDetail.SplittingAllowed
			DetailPopupMenu.Show(DetailGrid.PointToScreen(e.Location))
		End If
	End Sub

	' Sets locations dropdown data when the editor is activated
	Private Sub DetailView_ShownEditor(Sender As Object, e As EventArgs) Handles DetailView.ShownEditor
		Dim View As AdvBandedGridView = CType(Sender, AdvBandedGridView)
		' Only the location column's lookup editor gets per-product data.
		If View.FocusedColumn Is DetailLocationColumn AndAlso TypeOf View.ActiveEditor Is GridLookUpEdit Then
			Dim Edit As GridLookUpEdit = View.ActiveEditor

			' Reposition popup after rows are added
			RemoveHandler Edit.Properties.View.RowCountChanged, AddressOf OnRowCountChanged
			' Removing the handler before adding it keeps a single subscription even when the same
			' editor is shown many times.
			AddHandler Edit.Properties.View.RowCountChanged, AddressOf OnRowCountChanged

			' Get the valid locations for selected product
			If Not Picklist Is Nothing AndAlso Not PicklistDetail Is Nothing AndAlso Not Picklist.GUIDWarehouse = "" AndAlso Not PicklistDetail.GUIDProduct = "" Then
				' With both a warehouse and a product, the editor lists that product's locations
				' in the warehouse. Otherwise it falls back to the warehouse-filtered view set
				' when the picklist gained focus.
				Edit.Properties.DataSource = Inventory.GetLocationsDataTable(m_Session, PicklistDetail.GUIDProduct, Picklist.GUIDWarehouse).DefaultView
			Else
				Edit.Properties.DataSource = CType(Me.DetailLocationColumn.ColumnEdit, RepositoryItemLookUpEditBase).DataSource
			End If
		End If
	End Sub

	' Reposition popup
	Private Sub OnRowCountChanged(Sender As Object, e As EventArgs)
		Dim View As GridView = CType(Sender, GridView)
		' TryCast gives Nothing when the active editor is not a lookup, and UpdatePopupFormSize
		' then returns at once.
		Dim Edit As GridLookUpEdit = TryCast(DetailView.ActiveEditor, GridLookUpEdit)
		UpdatePopupFormSize(Edit)
	End Sub
	' Adjust the grid look up edit's popup form size to more precisely show its content
	Private Sub UpdatePopupFormSize(Edit As GridLookUpEdit)
		If Edit Is Nothing Then Return
		Dim View As GridView = Edit.Properties.View
		Dim Form As Popup.PopupGridLookUpEditForm = CType(Edit, DevExpress.Utils.Win.IPopupControl).PopupWindow
		Dim Info = TryCast(View.GetViewInfo(), GridViewInfo)

		If Form Is Nothing Then Return

		' Height is the view's content height, computed for a nominal 200x200 area, plus the close
		' button and a 10-pixel margin. For example, 120 pixels of rows and a 20-pixel button give
		' 150.
		Form.Height = Info.CalcRealViewHeight(New Rectangle(0, 0, 200, 200), True) + Form.CloseButton.Height + 10
		Form.Refresh()
	End Sub

	Private Sub SplitMenuItem_Click(sender As Object, e As EventArgs) Handles SplitMenuItem.Click
		Dim CurrentDetail As PicklistDetail = PicklistDetail
		' The detail returned by Split becomes the current detail.
		If Not CurrentDetail Is Nothing Then PicklistDetail = CurrentDetail.Split()
	End Sub
	Private Sub DeleteDetailMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteDetailMenuItem.Click
		' The lock is checked again here, not only when the menu item is enabled. The actual
		' deletion is left to whoever handles the event.
		If Not m_Locked Then RaiseEvent DeleteDetailRequested()
	End Sub

	Private Sub PicklistsControl_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
		UpdateUI()
	End Sub

	''' <summary>
	''' Enter validates, commits the row and moves down. Tab or Shift+Tab closes the editor,
	''' validates, applies column locks and moves to the next or previous editable visible column,
	''' wrapping to an adjacent row at most once. Delete (with Ctrl, or when the focused-row
	''' appearance is on), Ctrl+Insert and Ctrl+Up/Down call optional callbacks. A Nothing callback
	''' still swallows its key.
	''' </summary>
	Protected Friend Shared Sub GridKeyDownHandler(View As GridView, e As KeyEventArgs, SetColumnLocks As Action, ValidateAndUpdate As Func(Of Boolean), HasError As Func(Of Boolean), DeleteRow As Action, InsertRow As Action, MoveUp As Action, MoveDown As Action)
		If e.KeyCode = Keys.Return Then
			' A failed validation swallows Enter and leaves the row and editor where they are.
			If Not ValidateAndUpdate Is Nothing AndAlso Not ValidateAndUpdate() Then
				e.Handled = True
				Return
			End If
			e.Handled = True
			View.CloseEditor()
			View.UpdateCurrentRow()
			View.MoveNext()
		ElseIf e.KeyCode = Keys.Tab Then
			' For Tab the editor is closed before validating, unlike the Enter branch.
			View.CloseEditor()
			If Not ValidateAndUpdate Is Nothing AndAlso Not ValidateAndUpdate() Then
				e.Handled = True
				Return
			End If
			If Not SetColumnLocks Is Nothing Then SetColumnLocks()
			If Not View.FocusedColumn Is Nothing Then
				Dim ColumnIndex As Integer = View.FocusedColumn.VisibleIndex
				Dim MovedColumns As Integer = If(e.Shift, -1, 1)
				Dim Moved As Boolean = False
				Dim NewIndex As Integer = ColumnIndex + MovedColumns
				' Skips read-only or non-editable columns. Example: at index 2 of 5 visible
				' columns, with 3 and 4 not editable, Tab tries 3, 4, then 5. Index 5 is out of
				' range, so the loop wraps: MoveNext and index 0. If the index runs out again
				' after a wrap, or wrapping is blocked by errors or the first or last row, the
				' loop ends with the column unchanged.
				Do
					If Not Moved Then
						If NewIndex < 0 AndAlso (HasError Is Nothing OrElse Not HasError()) AndAlso Not View.HasColumnErrors AndAlso Not View.IsFirstRow Then
							View.MovePrev()
							NewIndex = View.VisibleColumns.Count - 1
							Moved = True
						ElseIf NewIndex >= View.VisibleColumns.Count AndAlso (HasError Is Nothing OrElse Not HasError()) AndAlso Not View.HasColumnErrors AndAlso Not View.IsLastVisibleRow Then
							View.MoveNext()
							NewIndex = 0
							Moved = True
						End If
					End If
					If NewIndex >= 0 AndAlso NewIndex < View.VisibleColumns.Count Then
						If Not View.VisibleColumns(NewIndex).ReadOnly AndAlso View.VisibleColumns(NewIndex).OptionsColumn.AllowEdit Then
							View.FocusedColumn = View.VisibleColumns(NewIndex)
							Exit Do
						Else
							NewIndex = NewIndex + If(e.Shift, -1, 1)
						End If
					Else
						Exit Do
					End If
				Loop
				' Tab is always consumed here so focus stays inside the grid, which View.Focus
				' then reactivates.
				e.Handled = True
				View.Focus()
			End If
		ElseIf ((e.Control OrElse View.OptionsSelection.EnableAppearanceFocusedRow) AndAlso e.KeyCode = Keys.Delete) Then
			e.Handled = True
			If Not DeleteRow Is Nothing Then DeleteRow()
		ElseIf e.Control AndAlso e.KeyCode = Keys.Insert Then
			e.Handled = True
			If Not InsertRow Is Nothing Then InsertRow()
		ElseIf e.Control AndAlso e.KeyCode = Keys.Up Then
			e.Handled = True
			If Not MoveUp Is Nothing Then MoveUp()
		ElseIf e.Control AndAlso e.KeyCode = Keys.Down Then
			e.Handled = True
			If Not MoveDown Is Nothing Then MoveDown()
		End If
	End Sub
#End Region

#Region " Lookup Handlers "

	Private Sub DetailLocationGridLookUpEdit_CustomDisplayText(sender As Object, e As DevExpress.XtraEditors.Controls.CustomDisplayTextEventArgs) Handles DetailLocationGridLookUpEdit.CustomDisplayText
		' Uses the column's DisplayFormat so the editor shows the same text as the grid cell.
		e.DisplayText = DetailLocationColumn.DisplayFormat.GetDisplayText(e.Value)
	End Sub

#End Region

#Region " DetailView Event Handlers "

	Public ReadOnly Property HasError As Boolean
		Get
			' True when either the detail view or the lot view reports an error.
			Return OurGrid.ViewHasError(DetailView) OrElse OurGrid.ViewHasError(LotView)
		End Get
	End Property
	' Returns true if no errors
	Public Function ValidateAndUpdate() As Boolean
		' Both pending editor values are posted first so they count in the error check that
		' follows.
		DetailView.PostEditor()
		LotView.PostEditor()
		If Not HasError Then UpdateUI()
		Return Not HasError
	End Function

	Private Sub DetailView_KeyDown(sender As Object, e As KeyEventArgs) Handles DetailView.KeyDown,
	 DetailQtyTextEdit.KeyDown, DetailWeightLengthTextEdit.KeyDown
		' Only validation is supplied. Delete is swallowed here without action, and
		' DetailView_KeyUp raises the deletion request instead.
		GridKeyDownHandler(DetailView, e, Nothing, AddressOf ValidateAndUpdate, Nothing, Nothing, Nothing, Nothing, Nothing)
	End Sub

#End Region

#Region " LotView Event Handlers "

	Private Sub LotView_FilterEditorCreated(sender As Object, e As FilterControlEventArgs) Handles LotView.FilterEditorCreated
		RaiseEvent LotFocusedRowChanged()
	End Sub

	Private Sub LotView_KeyDown(sender As Object, e As KeyEventArgs) Handles LotView.KeyDown, LotQtyPickedTextEdit.KeyDown,
	 LotWeightTextEdit.KeyDown
		' The lot grid gets navigation only; deleting lots is handled in LotView_KeyUp.
		GridKeyDownHandler(LotView, e, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
	End Sub

	' Catch deletion of selected rows
	Private Sub DetailView_KeyUp(sender As Object, e As KeyEventArgs) Handles DetailView.KeyUp
		Dim View As AdvBandedGridView = CType(sender, AdvBandedGridView)
		' Requires exactly one selected non-empty row, the same Ctrl or focused-row rule as the
		' key-down handler, a detail that permits deletion, and an unlocked control.
		If e.KeyCode = Keys.Delete AndAlso View.SelectedRowsCount = 1 AndAlso Not View.GetRow(View.GetSelectedRows()(0)) Is Nothing _
		 AndAlso (e.Control OrElse View.OptionsSelection.EnableAppearanceFocusedRow) AndAlso (Not PicklistDetail Is Nothing _
		 AndAlso PicklistDetail.DeletionAllowed) AndAlso Not m_Locked Then
			e.Handled = True
			RaiseEvent DeleteDetailRequested()
		End If
	End Sub
	' Commit a new row after every cell's value is updated
	Private Sub LotView_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles LotView.CellValueChanged
		' If focused on new row(s) and need to save, save them now to avoid problems for the new blank row.
		LotView_AddBlankNewItemRow()

		' Update grid footers
		UpdateUI()

		MarkBeingPicked()

		RaiseEvent ModifiedByUser()
	End Sub

	Private Sub LotView_KeyUp(sender As Object, e As KeyEventArgs) Handles LotView.KeyUp
		Dim View As AdvBandedGridView = LotView
		If e.KeyCode = Keys.Delete AndAlso View.SelectedRowsCount = 1 AndAlso Not View.GetRow(View.GetSelectedRows()(0)) Is Nothing _
		 AndAlso (e.Control OrElse View.OptionsSelection.EnableAppearanceFocusedRow) Then
			e.Handled = True
			DeleteLotRow()
		End If
	End Sub
	''' <summary>
	''' Deletes the current detail and moves focus to Sibling. Sibling must be a different detail of
	''' the same order line in this picklist; otherwise nothing happens. Views and labels refresh
	''' even if Delete throws.
	''' </summary>
	Public Sub DeleteDetail(ByVal Sibling As PicklistDetail)
		If PicklistDetail Is Nothing OrElse Sibling Is Nothing Then Return
		If ((PicklistDetail Is Sibling) OrElse Not Sibling.GUIDOrderDetail = PicklistDetail.GUIDOrderDetail) Then Return
		If Not Sibling.Parent Is Picklist Then Return

		Dim View As AdvBandedGridView = DetailView
		View.CloseEditor()
		' In-progress edits are discarded so the pending row is not committed around the deletion.
		View.CancelUpdateCurrentRow()
		Try
			PicklistDetail.Delete()
			' Runs only when Delete succeeds; after a failure, focus stays on the original detail.
			PicklistDetail = Sibling
		Catch Except As Exception
			MsgBox(Except.Message, MsgBoxStyle.Exclamation, Common.ProductName)
		End Try
		DetailView_FocusedRowChanged(Nothing, Nothing)
		UpdateRemainingLabel()
		UpdateUI()
	End Sub
	''' <summary>
	''' Needs a focused lot. The confirmation defaults to No, and the row deleted is the view's
	''' first selected row.
	''' </summary>
	Public Sub DeleteLotRow()
		If PicklistDetailLot Is Nothing Then Return

		Dim View As AdvBandedGridView = LotView
		If MsgBox("You have selected 1 row for deletion." & vbNewLine & "Choose Yes to delete the row or No to exit.",
		 MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, Common.ProductName) = MsgBoxResult.Yes Then
			View.CloseEditor()
			View.CancelUpdateCurrentRow()
			Dim RowIndex = View.GetSelectedRows()(0)
			Dim PicklistDetailLot As PicklistDetailLot = View.GetRow(RowIndex)
			Try
				PicklistDetailLot.Delete()
			Catch Except As Exception
				MsgBox(Except.Message, MsgBoxStyle.Exclamation, Common.ProductName)
			End Try

			LotView_FocusedRowChanged(Nothing, Nothing)
			UpdateRemainingLabel()
			UpdateUI()
		End If
	End Sub

	''' <summary>
	''' If the focused new-item row already holds an object, its editor is closed and the row
	''' committed, so it becomes a real row and the grid can offer a fresh blank one.
	''' </summary>
	Private Sub LotView_AddBlankNewItemRow()
		Dim View As AdvBandedGridView = LotView
		If View.IsNewItemRow(View.FocusedRowHandle) Then
			Dim NewRow As PicklistDetailLot = View.GetRow(View.FocusedRowHandle)

			If Not NewRow Is Nothing Then

				' Commit blank new item row to view; first, close the editor after posting the value.
				OurGridView.CloseEditorAndUpdateCurrentRow(View)

			End If
		End If
	End Sub

	Private Sub LotView_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles LotView.FocusedRowChanged
		' Caches Nothing for an invalid handle, such as an empty lot grid. Other handlers also
		' call this directly with Nothing arguments.
		m_PicklistDetailLot = If(LotView.IsValidRowHandle(LotView.FocusedRowHandle),
		 CType(LotView.GetRow(LotView.FocusedRowHandle), PicklistDetailLot), Nothing)
	End Sub
#End Region

	Private Sub PicklistView_KeyDown(sender As Object, e As KeyEventArgs) Handles PicklistView.KeyDown
		GridKeyDownHandler(PicklistView, e, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
	End Sub

	Private Sub m_PicklistDetail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles m_PicklistDetail.PropertyChanged
		' Only changes to picked quantity or weight refresh the detail grid and the remaining
		' label.
		If e.PropertyName.IsIn("QtyPicked", "WeightPicked") AndAlso Not m_PicklistDetail Is Nothing Then
			DetailView.RefreshData()
			UpdateRemainingLabel()
		End If
	End Sub

	Private Sub DetailView_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles DetailView.RowCellStyle
		If e.Column Is DetailQtyPickedColumn Then
			Dim Detail As PicklistDetail = DetailView.GetRow(e.RowHandle)
			' Shows picked quantity in bold red while the amount picked for the order line differs
			' from the amount to pick; for example, 8 picked of 10 is highlighted.
			If Not Detail Is Nothing AndAlso Detail.QtyPickedForOrderDetail <> Detail.QtyToPickForOrderDetail Then
				e.Appearance.Font = New Font(e.Appearance.Font, FontStyle.Bold)
				e.Appearance.ForeColor = Color.Red
			End If
		End If
	End Sub
	''' <summary>
	''' Uses the same hit test as the picklist grid, but the row is a PicklistOrder object and is
	''' passed on directly.
	''' </summary>
	Private Sub OrderView_DoubleClick(sender As Object, e As EventArgs) Handles OrderView.DoubleClick
		Dim Args As MouseEventArgs = CType(e, MouseEventArgs)
		Dim Info As BandedGridHitInfo = OrderView.CalcHitInfo(Args.X, Args.Y)
		If OrderView.IsValidRowHandle(Info.RowHandle) Then
			Dim ItemRow As PicklistOrder = OrderView.GetRow(Info.RowHandle)
			If Not ItemRow Is Nothing Then
				RaiseEvent OrderDoubleClicked(ItemRow)
			End If
		End If
	End Sub
End Class
End Namespace
