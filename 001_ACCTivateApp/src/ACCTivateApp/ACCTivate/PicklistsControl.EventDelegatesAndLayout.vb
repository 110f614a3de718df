' Connects the picklist control's grids, tooltips and lot editor to their handlers, and saves and
' loads the detail grid layout. Edits to the lot table keep the dropdown's lot/serial availability
' in step. Lot changes, quantity changes and deletions each apply the matching AdjustAvailability
' call. ShownEditor applies a temporary adjustment and HiddenEditor undoes it, linked by two
' shared fields. Layout XML is stored at 96 DPI and rescaled for the screen. m_IgnoreEvents stops
' layout loads from raising LayoutChangedByUser.
Imports ACCTivateApp.ACCTivate.Documents
Imports System.Xml.Linq
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo

Namespace ACCTivateApp.ACCTivate
Partial Public Class PicklistsControl
    Inherits System.Windows.Forms.UserControl

#Region " Data Members "

#End Region

#Region " Events Defined In This Class "

    Public Delegate Sub DeleteDetailRequestedEventHandler()
    Public Delegate Sub DetailFocusedRowChangedEventHandler()
    Public Delegate Sub DisplayLinkEventHandler(ByVal XrefType As String, ByVal GUIDLink As String)
    Public Delegate Sub LayoutChangedByUserEventHandler()
    Public Delegate Sub LotFocusedRowChangedEventHandler()
    Public Delegate Sub ModifiedByUserEventHandler()
    Public Delegate Sub OrderDoubleClickedEventHandler(ByVal PicklistOrder As Documents.PicklistOrder)
    Public Delegate Sub PicklistDoubleClickedEventHandler(ByVal Picklist As Documents.Picklist)
    Public Delegate Sub PicklistFocusedRowChangedEventHandler()

#End Region

#Region " Events Passed or Handled "

    Private Sub OrderView_FocusedRowChanged(ByVal sender As Object, ByVal e As FocusedRowChangedEventArgs) Handles OrderView.FocusedRowChanged
        ' Caches the focused order, or Nothing when the handle is not a valid row, such as when
        ' the grid is empty.
        m_PicklistOrder = If(OrderView.IsValidRowHandle(OrderView.FocusedRowHandle), DirectCast(OrderView.GetRow(OrderView.FocusedRowHandle), Documents.PicklistOrder), Nothing)
    End Sub

    Private Sub PicklistToolTipController_GetActiveObjectInfo(ByVal sender As System.Object, ByVal e As DevExpress.Utils.ToolTipControllerGetActiveObjectInfoEventArgs) Handles PicklistToolTipController.GetActiveObjectInfo
        If e.SelectedControl Is Nothing Then Return
        Dim Grid As GridView = DirectCast(PicklistGrid.GetViewAt(e.ControlMousePosition), GridView)
        If Grid Is Nothing Then Return
        Dim Info As GridHitInfo = Grid.CalcHitInfo(e.ControlMousePosition)
        ' Only the status column gets a tooltip, which shows the cell's display text; other
        ' columns leave e.Info unset, so no tooltip appears.
        If Info.Column Is PicklistStatusColumn Then
            e.Info = New DevExpress.Utils.ToolTipControlInfo(New CellToolTipInfo(Info.RowHandle, Info.Column, "cell"), Grid.GetRowCellDisplayText(Info.RowHandle, Info.Column))
            Return
        End If
    End Sub

    Private Sub LotView_ShownEditor(ByVal sender As Object, ByVal e As EventArgs) Handles LotView.ShownEditor
        If LotView.FocusedColumn Is LotLotNumberColumn AndAlso TypeOf LotView.ActiveEditor Is GridLookUpEdit Then
            Dim LookupEditor As GridLookUpEdit = DirectCast(LotView.ActiveEditor, GridLookUpEdit)
            Dim DataSource As DataTable = DirectCast(DirectCast(LotLotNumberColumn.ColumnEdit, RepositoryItemGridLookUpEdit).DataSource, DataTable)
            If m_DropdownData IsNot Nothing AndAlso m_DropdownData.LotSerialInventory IsNot Nothing Then
                If PicklistDetailLot IsNot Nothing Then
                    ' The row's own picked quantity is given back to its lot while the editor is
                    ' open, so that lot counts as available to this row. For example, a lot
                    ' showing 6 available after this row picked 4 shows 10. Both values are kept
                    ' so HiddenEditor can reverse exactly this adjustment.
                    ShownEditorAdjustmentGUIDINVLotSerial = ToNullableGuid(PicklistDetailLot.GUIDINVLotSerial)
                    ShownEditorAdjustmentQtyPicked = CDec2(PicklistDetailLot.QtyPicked)
                    m_DropdownData.AdjustAvailability(ShownEditorAdjustmentGUIDINVLotSerial, ShownEditorAdjustmentQtyPicked)
                Else
                    ' With no current lot row nothing is adjusted, and the fields are cleared so
                    ' the later reversal in HiddenEditor works on empty values.
                    ShownEditorAdjustmentGUIDINVLotSerial = Nothing
                    ShownEditorAdjustmentQtyPicked = Nothing
                End If
                LookupEditor.Properties.DataSource = m_DropdownData.LotSerialInventory
            End If
        End If
    End Sub

    Private Sub LotView_HiddenEditor(ByVal sender As Object, ByVal e As EventArgs) Handles LotView.HiddenEditor
        If m_DropdownData IsNot Nothing Then
            ' Reverses the ShownEditor adjustment with the same lot and the negated quantity.
            ' Clearing the fields afterwards stops a second hide from reversing it twice.
            m_DropdownData.AdjustAvailability(ShownEditorAdjustmentGUIDINVLotSerial, -ShownEditorAdjustmentQtyPicked)
        End If
        ShownEditorAdjustmentGUIDINVLotSerial = Nothing
        ShownEditorAdjustmentQtyPicked = Nothing
    End Sub

    Private Sub LotGridLookupEdit_CustomDisplayText(ByVal sender As Object, ByVal e As CustomDisplayTextEventArgs) Handles LotGridLookupEdit.CustomDisplayText
        e.DisplayText = LotLotNumberColumn.DisplayFormat.GetDisplayText(e.Value)
    End Sub

    Private Sub DetailView_CustomRowFilter(ByVal sender As Object, ByVal e As RowFilterEventArgs) Handles DetailView.CustomRowFilter
        If m_GUIDOrder.HasValue Then
            ' While an order GUID is set, only details whose GUIDOrder matches it stay visible,
            ' looked up by list-source index. With no order set, or no detail found, e.Handled
            ' stays False and the grid's normal filtering decides.
            Dim Detail As PicklistDetail = If(DetailGrid.DataSource Is Nothing, Nothing, CType(DetailGrid.DataSource, PicklistDetails)(e.ListSourceRow))
            If Detail IsNot Nothing Then
                e.Visible = ToGuid(Detail.GUIDOrder).Equals(m_GUIDOrder.Value)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub m_PicklistLots_ColumnChanging(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_PicklistLots.ColumnChanging
        ' Moving a row to another lot returns its picked quantity to the old lot and takes it from
        ' the new one. For example, moving 3 from lot A to lot B adds 3 to A and subtracts 3 from
        ' B.
        If e.Column.ColumnName = "GUIDINVLotSerial" Then
            Dim OldGUIDINVLotSerial As Guid? = ToNullableGuid(e.Row("GUIDINVLotSerial"))
            Dim NewGUIDINVLotSerial As Guid? = ToNullableGuid(e.ProposedValue)
            Dim QtyPicked As Decimal = CDec2(e.Row("QtyPicked"))
            m_DropdownData.AdjustAvailability(OldGUIDINVLotSerial, QtyPicked)
            m_DropdownData.AdjustAvailability(NewGUIDINVLotSerial, -QtyPicked)
        ElseIf e.Column.ColumnName = "QtyPicked" Then
            Dim OldQtyPicked As Decimal = CDec2(e.Row("QtyPicked"))
            Dim NewQtyPicked As Decimal = CDec2(e.ProposedValue)
            Dim GUIDINVLotSerial As Guid? = ToNullableGuid(e.Row("GUIDINVLotSerial"))
            ' Passes the old minus new quantity, so raising a pick from 5 to 8 lowers the lot's
            ' availability by 3, and lowering it raises availability.
            m_DropdownData.AdjustAvailability(GUIDINVLotSerial, OldQtyPicked - NewQtyPicked)
        End If
    End Sub

    Private Sub m_PicklistLots_RowDeleting(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_PicklistLots.RowDeleting
        Dim QtyPicked As Decimal = CDec2(e.Row("QtyPicked"))
        Dim GUIDINVLotSerial As Guid? = ToNullableGuid(e.Row("GUIDINVLotSerial"))
        ' A deleted lot row hands its whole picked quantity back to its lot.
        m_DropdownData.AdjustAvailability(GUIDINVLotSerial, QtyPicked)
    End Sub

    Private Sub DetailView_BeforeLeaveRow(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowAllowEventArgs) Handles DetailView.BeforeLeaveRow
        ' Commits any pending lot-cell edit first so its validation runs. The detail row cannot be
        ' left while the lot view has an error.
        LotView.PostEditor()
        e.Allow = Not OurGrid.ViewHasError(LotView)
    End Sub

    Private Sub PicklistView_BeforeLeaveRow(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowAllowEventArgs) Handles PicklistView.BeforeLeaveRow
        ' Leaving a picklist row is allowed only when ValidateAndUpdate succeeds.
        e.Allow = ValidateAndUpdate()
    End Sub

    Private Sub DetailToolTipController_GetActiveObjectInfo(ByVal sender As System.Object, ByVal e As DevExpress.Utils.ToolTipControllerGetActiveObjectInfoEventArgs) Handles DetailToolTipController.GetActiveObjectInfo
        If e.SelectedControl Is Nothing Then Return
        Dim Grid As GridView = DirectCast(DetailGrid.GetViewAt(e.ControlMousePosition), GridView)
        If Grid Is Nothing Then Return
        Dim Info As GridHitInfo = Grid.CalcHitInfo(e.ControlMousePosition)
        ' Shown only when the control is unlocked, over the picked-quantity column of a numbered
        ' detail. It directs the user to enter the quantity in the serial or lot grid.
        If Not m_Locked AndAlso Info.Column Is DetailQtyPickedColumn Then
            Dim RowHandle As Integer = Info.RowHandle
            If DetailView.IsValidRowHandle(RowHandle) Then
                Dim Detail As PicklistDetail = DirectCast(DetailView.GetRow(RowHandle), PicklistDetail)
                If Detail IsNot Nothing Then
                    If Detail.IsNumbered Then
                        e.Info = New DevExpress.Utils.ToolTipControlInfo(New CellToolTipInfo(Info.RowHandle, Info.Column, "cell"), "Enter picked qty in " & If(Detail.IsSerial, "serial", "lot") & " # grid below")
                        Return
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub RepositoryItemLookUpEdit_Closed(ByVal sender As Object, ByVal e As ClosedEventArgs) Handles LotGridLookupEdit.Closed
        ' Returns early when the close happens inside a Control.FocusInternal call, detected by
        ' searching the current stack trace text. Otherwise it posts the chosen lot, refreshes the
        ' UI and returns focus to the lot grid.
        If Environment.StackTrace.Contains("System.Windows.Forms.Control.FocusInternal") Then Return
        LotView.PostEditor()
        UpdateUI()
        LotGrid.Focus()
    End Sub

    Private Sub DetailInfo_DisplayLink(ByVal XrefType As String, ByVal GUIDLink As String) Handles DetailInfo.DisplayLink
        RaiseEvent DisplayLink(XrefType, GUIDLink)
    End Sub

    Private Sub DetailView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailView.DoubleClick
        ' Treats the event args as DXMouseEventArgs to get the click location. Only a cell in the
        ' product ID or description column opens a link.
        Dim Info As BandedGridHitInfo = DetailView.CalcHitInfo(DirectCast(e, DevExpress.Utils.DXMouseEventArgs).Location)
        If Info.InRow AndAlso Info.InRowCell AndAlso (Info.Column Is DetailProductIDColumn OrElse Info.Column Is DetailDescriptionColumn) Then
            Dim Detail As PicklistDetail = DirectCast(DetailView.GetRow(Info.RowHandle), PicklistDetail)
            If Detail IsNot Nothing Then
                ' Raises a link of type "P" with the detail's product GUID.
                RaiseEvent DisplayLink("P", Detail.GUIDProduct)
            End If
        End If
    End Sub

#Region " Screen Locator "

    ''' <summary>
    ''' Widths are stored relative to 96 DPI. At DPIX 144 a width of 100 scales to 150, and
    ''' DeScaleWidth maps 150 back to 100.
    ''' </summary>
    Public Function ScaleWidth(ByVal Width As Integer) As Integer
        ScaleWidth = CType(Width * m_Scaler.DPIX / 96.0F, Integer)
    End Function

    Public Function DeScaleWidth(ByVal Width As Integer) As Integer
        DeScaleWidth = CType(Width * 96 / m_Scaler.DPIX, Integer)
    End Function

    Public Function ScaleHeight(ByVal Height As Integer) As Integer
        ScaleHeight = CType(Height * m_Scaler.DPIY / 96.0F, Integer)
    End Function

    Public Function DeScaleHeight(ByVal Height As Integer) As Integer
        DeScaleHeight = CType(Height * 96 / m_Scaler.DPIY, Integer)
    End Function

    Public Function DetailViewToXml(ByVal ScaleToStandardDPI As Boolean) As XDocument
        ' When ScaleToStandardDPI is set, column widths are converted to 96 DPI through
        ' DeScaleWidth; otherwise no converter is passed.
        Return OurAdvBandedGridView.ToXML(DetailView, If(ScaleToStandardDPI, Function(X As Integer) DeScaleWidth(X), Nothing))
    End Function

    Public Function DetailViewToXml() As String
        ' The string form is always stored at standard DPI and unformatted, matching
        ' DetailViewFromXml(String), which scales it back up.
        Return DetailViewToXml(True).ToString(SaveOptions.DisableFormatting)
    End Function

    Public Sub DetailViewFromXml(ByVal Definition As XDocument, ByVal ScaleFromStandardDPI As Boolean)
        ' Saves the previous flag and restores it in Finally, so column width and position events
        ' stay silent during the load, even if it throws. UpdateUI runs only after the flag is
        ' restored.
        Dim SavedIgnoreEvents As Boolean = m_IgnoreEvents
        m_IgnoreEvents = True
        Try
            OurAdvBandedGridView.FromXml(DetailView, Definition, If(ScaleFromStandardDPI, Function(X As Integer) ScaleWidth(X), Nothing))
        Finally
            m_IgnoreEvents = SavedIgnoreEvents
        End Try
        UpdateUI()
    End Sub

    Public Sub DetailViewFromXml(ByVal Layout As String)
        Using Reader As New System.IO.StringReader(Layout)
            DetailViewFromXml(XDocument.Load(Reader), True)
        End Using
    End Sub

    Public Sub DetailViewRestoreLayout()
        ' The initial layout is loaded without scaling. LayoutChangedByUser is then raised
        ' explicitly, because the load itself suppressed that event.
        DetailViewFromXml(m_InitialDetailView, False)
        RaiseEvent LayoutChangedByUser()
    End Sub

    Private Sub DetailRestoreLayoutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailRestoreLayoutMenuItem.Click
        DetailViewRestoreLayout()
    End Sub

    Private Sub DetailView_ColumnWidthChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ColumnEventArgs) Handles DetailView.ColumnWidthChanged
        ' Only user resizes report a layout change; widths set while a layout loads are ignored.
        If Not m_IgnoreEvents Then
            RaiseEvent LayoutChangedByUser()
        End If
    End Sub

#End Region

    Public Sub Terminate()
        ' Forwards termination to the detail info panel.
        DetailInfo.Terminate()
    End Sub

    Private Sub DetailView_ColumnPositionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DetailView.ColumnPositionChanged
        ' Column moves report a layout change except while a layout is being loaded.
        If Not m_IgnoreEvents Then
            RaiseEvent LayoutChangedByUser()
        End If
    End Sub

#End Region

End Class
End Namespace
