' Supplies the per-row dropdown lists of the order detail grid and some of the control's event
' plumbing. DropdownData owns one loader per list: display units and price units keyed by product,
' and locations and product warehouses keyed by product plus warehouse. A caller passes the
' current SalesOrderDetail to a loader's Refresh, which checks the GUIDs and then calls the
' subclass's LoadData to query the session's connections and expose the result through View. The
' unit loaders use the shared AddUniqueValue so that the line's saved unit stays in the list. The
' rest of the file relays the sales order's warehouse prompt, declares the control's event
' delegates and shows lock-reason tooltips over grid cells.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports System.Data
Imports System.Drawing
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Base
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Columns
Imports ACCTivateApp.ACCTivate.ComboListCellEditor
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Accounts
Imports DevExpress.Utils
Imports DevExpress.XtraTab
Imports ACCTivateApp.ACCTivate.Inventory

Namespace ACCTivateApp.ACCTivate
    Partial Public Class OrderDetailGridControl
        Inherits UserControlAcct

        ''' <summary>
        ''' Base for dropdown lists that depend only on the detail's product; subclasses supply the
        ''' query through LoadData and callers read the latest result from View.
        ''' </summary>
        Private MustInherit Class ProductRelatedData

#Region "Member Variables"

            Private m_Parent As OrderDetailGridControl
            ''' <summary>
            ''' Compared in Refresh against the incoming product; a reload happens whenever the two
            ''' differ.
            ''' </summary>
            Private m_GUIDProduct As Nullable(Of Guid)
            Private m_View As DataView

#End Region

#Region " Constructors "

            Public Sub New(ByVal Parent As OrderDetailGridControl)
                MyBase.New()
                m_Parent = Parent
            End Sub

#End Region

#Region " Properties "

            Public ReadOnly Property View() As DataView
                Get
                    Return m_View
                End Get
            End Property

            Public ReadOnly Property GUIDProduct As Nullable(Of Guid)
                Get
                    Return m_GUIDProduct
                End Get
            End Property

#End Region

#Region " Functions / Subroutines "

            ''' <summary>
            ''' Leaves View unchanged when the detail is Nothing or its product does not convert to
            ''' a GUID, so the previously loaded list stays bound; otherwise View is replaced by
            ''' LoadData's result unless the product equals m_GUIDProduct.
            ''' </summary>
            Public Sub Refresh(ByVal Detail As SalesOrderDetail)
                If Detail Is Nothing Then Exit Sub

                Dim GUIDProduct As Nullable(Of Guid) = Common.ToNullableGuid(Detail.GUIDProduct)
                If Not GUIDProduct.HasValue Then Exit Sub
                If GUIDProduct.Equals(m_GUIDProduct) Then Exit Sub
                m_View = LoadData(Detail)

            End Sub

            ''' <summary>
            ''' Called by Refresh once the GUID checks pass; each subclass returns a view built for
            ''' that detail.
            ''' </summary>
            Public MustOverride Function LoadData(ByVal Detail As SalesOrderDetail) As DataView

#End Region

        End Class

        ''' <summary>
        ''' Same refresh pattern as ProductRelatedData but keyed on product and warehouse together;
        ''' the fields are Protected, so subclasses can read the parent and the stored GUIDs.
        ''' </summary>
        Private MustInherit Class ProductWarehouseRelatedData

#Region "Member Variables"

            Protected m_Parent As OrderDetailGridControl
            Protected m_GUIDProduct As Nullable(Of Guid)
            Protected m_GUIDWarehouse As Nullable(Of Guid)
            Protected m_View As DataView

#End Region

#Region " Constructors "

            Public Sub New(ByVal Parent As OrderDetailGridControl)
                MyBase.New()
                m_Parent = Parent
            End Sub

#End Region

#Region " Properties "

            Public ReadOnly Property View() As DataView
                Get
                    Return m_View
                End Get
            End Property

            Public ReadOnly Property GUIDProduct As Nullable(Of Guid)
                Get
                    Return m_GUIDProduct
                End Get
            End Property

            Public ReadOnly Property GUIDWarehouse As Nullable(Of Guid)
                Get
                    Return m_GUIDWarehouse
                End Get
            End Property

#End Region

#Region " Functions / Subroutines "

            Public Sub Refresh(ByVal Detail As SalesOrderDetail)
                If Detail Is Nothing Then Exit Sub

                Dim GUIDProduct As Nullable(Of Guid) = Common.ToNullableGuid(Detail.GUIDProduct)
                Dim GUIDWarehouse As Nullable(Of Guid) = Common.ToNullableGuid(Detail.GUIDWarehouse)

                ' Both GUIDs must convert; a line with a product but no warehouse keeps the
                ' previous View.
                If Not GUIDProduct.HasValue OrElse Not GUIDWarehouse.HasValue Then Exit Sub
                ' Reloading is skipped only when both GUIDs match the stored pair; a change in
                ' either one reloads.
                If GUIDProduct.Equals(m_GUIDProduct) AndAlso GUIDWarehouse.Equals(m_GUIDWarehouse) Then Exit Sub
                m_View = LoadData(Detail)

            End Sub

            Public MustOverride Function LoadData(ByVal Detail As SalesOrderDetail) As DataView

#End Region

        End Class

        Private Class ProductUnitData
            Inherits ProductRelatedData

#Region " Constructors "

            Public Sub New(ByVal Parent As OrderDetailGridControl)
                MyBase.New(Parent)
            End Sub

#End Region

#Region " Functions / Subroutines "

            Public Overrides Function LoadData(ByVal Detail As SalesOrderDetail) As DataView
                ' Builds a T-SQL batch that puts the quoted product GUID into @GUIDProduct once,
                ' then selects the product's alternate units whose StockingUnits value equals the
                ' product's own Unit in tbProduct.
                Dim strSelect As String = " DECLARE @GUIDProduct UNIQUEIDENTIFIER" _
                & " SELECT @GUIDProduct = " & Common.DBQuote(Detail.GUIDProduct, False) _
                & " SELECT Unit FROM ProductAltUnit WHERE GUIDProduct = @GUIDProduct AND StockingUnits = (SELECT Unit FROM tbProduct WHERE GUIDProduct = @GUIDProduct)"

                Dim t As DataTable = Detail.SalesOrder.Session.Connections.ReturnDataTable(strSelect, "DisplayUnit")
                ' Appends the line's current DisplayUnit when the query did not return it. For
                ' example, if the query yields EA and CS and the line holds BX, the list becomes
                ' EA, CS, BX, so the editor can still show the saved value.
                DropdownData.AddUniqueValue(t, "Unit", "Unit", Detail.DisplayUnit)
                Return t.DefaultView

            End Function

#End Region

        End Class

        Private Class ProductPriceUnitData
            Inherits ProductRelatedData

#Region " Constructors "

            Public Sub New(ByVal Parent As OrderDetailGridControl)
                MyBase.New(Parent)
            End Sub

#End Region

#Region " Functions / Subroutines "

            ''' <summary>
            ''' Same query as ProductUnitData; only the table name and the kept value, PriceUnit,
            ''' differ.
            ''' </summary>
            Public Overrides Function LoadData(ByVal Detail As SalesOrderDetail) As DataView
                Dim strSelect As String = " DECLARE @GUIDProduct UNIQUEIDENTIFIER" _
                & " SELECT @GUIDProduct = " & Common.DBQuote(Detail.GUIDProduct, False) _
                & " SELECT Unit FROM ProductAltUnit WHERE GUIDProduct = @GUIDProduct AND StockingUnits = (SELECT Unit FROM tbProduct WHERE GUIDProduct = @GUIDProduct)"

                Dim t As DataTable = Detail.SalesOrder.Session.Connections.ReturnDataTable(strSelect, "PriceUnit")
                ' Keeps the line's current PriceUnit selectable even when the query did not return
                ' it.
                DropdownData.AddUniqueValue(t, "Unit", "Unit", Detail.PriceUnit)
                Return t.DefaultView

            End Function

#End Region

        End Class

        Private Class LocationData
            Inherits ProductWarehouseRelatedData

#Region " Constructors "

            Public Sub New(ByVal Parent As OrderDetailGridControl)
                MyBase.New(Parent)
            End Sub

#End Region

#Region " Functions / Subroutines "

            Public Overrides Function LoadData(ByVal Detail As SalesOrderDetail) As DataView
                ' With either GUID string empty, returns a view over the parent's LocationTable
                ' whose "1=0" filter matches no row, giving an empty list that still has that
                ' table's columns, sorted by Sequence.
                If Detail.GUIDWarehouse = "" OrElse Detail.GUIDProduct = "" Then Return New DataView(m_Parent.LocationTable, "1=0", "Sequence", DataViewRowState.CurrentRows)
                Return GetLocationsDataTable(Detail.SalesOrder.Session, Detail.GUIDProduct, Detail.GUIDWarehouse, True, True).DefaultView
            End Function

#End Region

        End Class

        Private Class ProductWarehouseData
            Inherits ProductWarehouseRelatedData

#Region " Constructors "

            Public Sub New(ByVal Parent As OrderDetailGridControl)
                MyBase.New(Parent)
            End Sub

#End Region

#Region " Functions / Subroutines "

            Public Overrides Function LoadData(ByVal Detail As SalesOrderDetail) As DataView
                ' With a product, the warehouses are loaded for that product; otherwise the fixed
                ' all-zero GUID literal is passed in its place.
                If Detail.GUIDProduct <> "" Then Return GetWarehouseDataTable(Detail.SalesOrder.Session, Detail.GUIDProduct, True, True).DefaultView
                Return GetWarehouseDataTable(Detail.SalesOrder.Session, "{00000000-0000-0000-0000-000000000000}", True, True).DefaultView
            End Function

#End Region

        End Class

        ''' <summary>
        ''' Holds one loader per dropdown, all created in the constructor with the same parent and
        ''' exposed through read-only properties; the loaders are never replaced afterwards.
        ''' </summary>
        Private Class DropdownData

#Region "Member Variables"

            Private m_Parent As OrderDetailGridControl
            Private m_GUIDProduct As Nullable(Of Guid)
            Private m_GUIDWarehouse As Nullable(Of Guid)
            Private m_UnitData As ProductUnitData
            Private m_PriceUnitData As ProductPriceUnitData
            Private m_LocationData As LocationData
            Private m_ProductWarehouseData As ProductWarehouseData

#End Region

#Region " Constructors "

            Public Sub New(ByVal Parent As OrderDetailGridControl)
                MyBase.New()
                m_Parent = Parent
                m_UnitData = New ProductUnitData(Parent)
                m_PriceUnitData = New ProductPriceUnitData(Parent)
                m_LocationData = New LocationData(Parent)
                m_ProductWarehouseData = New ProductWarehouseData(Parent)
            End Sub

#End Region

#Region " Properties "

            Public ReadOnly Property UnitData() As ProductUnitData
                Get
                    Return m_UnitData
                End Get
            End Property

            Public ReadOnly Property PriceUnitData() As ProductPriceUnitData
                Get
                    Return m_PriceUnitData
                End Get
            End Property

            Public ReadOnly Property LocationData() As LocationData
                Get
                    Return m_LocationData
                End Get
            End Property

            Public ReadOnly Property ProductWarehouseData() As ProductWarehouseData
                Get
                    Return m_ProductWarehouseData
                End Get
            End Property

#End Region

#Region " Functions / Subroutines "

            ''' <summary>
            ''' Adds Value as a new row only when no row already has it in ValueMember; both
            ''' ValueMember and DisplayMember are set to Value. A Nothing value adds nothing.
            ''' </summary>
            Protected Friend Shared Sub AddUniqueValue(ByVal Table As DataTable, ByVal ValueMember As String, ByVal DisplayMember As String, ByVal Value As Object)
                If Value Is Nothing Then Exit Sub
                ' FindRow searches the view's sort key, so the view is sorted on ValueMember. The
                ' row is added to Table itself, so the Table.DefaultView returned by the loaders
                ' shows it too.
                Dim v As New DataView(Table, "", ValueMember, DataViewRowState.CurrentRows)
                Dim r As DataRow = v.FindRow(Value)
                If r Is Nothing Then
                    r = Table.NewRow
                    r(ValueMember) = Value
                    r(DisplayMember) = Value
                    Table.Rows.Add(r)
                End If
            End Sub

#End Region

        End Class

#Region "Events"

#Region "PromptToAddWarehouse Event"

        ''' <summary>
        ''' Re-raises the sales order's prompt as this control's own event. Cancel, Created and
        ''' Handled are passed ByRef, so whatever a subscriber sets reaches the sales order.
        ''' </summary>
        Private Sub m_SalesOrder_PromptToAddWarehouse(Sender As Object, ProductID As String, WarehouseID As String, GUIDProduct As Guid, GUIDWarehouse As Guid, ProductWarehouseRecordCount As Integer, ByRef Cancel As Boolean, ByRef Created As Boolean, ByRef Handled As Boolean) Handles m_SalesOrder.PromptToAddWarehouse
            RaiseEvent PromptToAddWarehouse(Sender, ProductID, WarehouseID, GUIDProduct, GUIDWarehouse, ProductWarehouseRecordCount, Cancel, Created, Handled)
        End Sub

#End Region

#End Region


#Region "Delegates"

        ''' <summary>
        ''' In these signatures, ByRef parameters carry a handler's answer back to the raiser, such
        ''' as a chosen PriceCode, ProductID or GUIDs, along with a Handled flag.
        ''' </summary>
        Public Delegate Sub BrowseForPriceCodeEventHandler(ByVal Sender As Object, ByRef PriceCode As String, ByRef Handled As Boolean)
        Public Delegate Sub BrowseForProductEventHandler(ByVal Sender As Object, ByRef ProductID As String, ByRef GUIDProduct As Nullable(Of Guid), ByRef GUIDWarehouse As Nullable(Of Guid), ByRef Handled As Boolean)
        Public Delegate Sub CurrentDetailPropertyChangedEventHandler(ByVal Sender As Object, ByVal PropertyName As String)
        Public Delegate Sub ExpressionErrorEventHandler(ByVal Message As String)
        Public Delegate Sub FocusedColumnChangedEventHandler(ByVal Sender As Object, ByVal ColumnIndex As Integer)
        Public Delegate Sub FocusedRowChangedEventHandler(ByVal Sender As Object, ByVal RowIndex As Integer)
        Public Delegate Sub LayoutChangedByUserEventHandler(ByVal Sender As Object)
        Public Delegate Sub LookupProductIDEventHandler(ByVal Sender As Object, ByRef ProductID As String, ByRef GUIDProduct As Nullable(Of Guid), ByRef RecordCount As Integer, ByRef Handled As Boolean)
        Public Delegate Sub PromptToAddWarehouseEventHandler(ByVal Sender As Object, ByVal ProductID As String, ByVal WarehouseID As String, ByVal GUIDProduct As Guid, ByVal GUIDWarehouse As Guid, ByVal ProductWarehouseRecordCount As Integer, ByRef Cancel As Boolean, ByRef Created As Boolean, ByRef Handled As Boolean)
        Public Delegate Sub RecomputedEventHandler(ByVal Sender As Object)
        Public Delegate Sub ShowSpecialInstructionsEventHandler(ByVal Sender As Object, ByRef SpecialInstructions As String, ByRef Handled As Boolean)

#End Region

        ''' <summary>
        ''' Shows the text stored in m_LockReasons for a column as a tooltip, keyed by the column's
        ''' Name; nothing is shown while the control is Locked or when the reason is empty.
        ''' </summary>
        Private Sub DetailToolTipController_GetActiveObjectInfo(ByVal sender As Object, ByVal e As DevExpress.Utils.ToolTipControllerGetActiveObjectInfoEventArgs) Handles DetailToolTipController.GetActiveObjectInfo
            If e.SelectedControl Is Nothing Then Exit Sub
            ' When the pointer is over the open in-cell editor, the focused column supplies the
            ' reason; otherwise the cell under the pointer is found by a hit test.
            If e.SelectedControl Is View.ActiveEditor Then
                If Not Locked AndAlso View.ActiveEditor IsNot Nothing AndAlso View.FocusedColumn IsNot Nothing Then
                    Dim ColumnIndex As String = View.FocusedColumn.Name
                    If m_LockReasons.ContainsKey(ColumnIndex) AndAlso m_LockReasons(ColumnIndex) <> "" Then
                        ' The first argument identifies the hovered item, so the controller can
                        ' tell one tooltip target from another.
                        e.Info = New ToolTipControlInfo(CObj(View.ActiveEditor).ToString, m_LockReasons(ColumnIndex))
                    End If
                End If
            Else
                ' Maps the pointer to the grid view beneath it; with no view at that point there
                ' is no cell to describe.
                Dim TempView As GridView = CType(Grid.GetViewAt(e.ControlMousePosition), GridView)
                If TempView Is Nothing Then Exit Sub
                Dim Info As GridHitInfo = TempView.CalcHitInfo(e.ControlMousePosition)
                ' Only cells in the focused row get a reason, so hovering over other rows shows
                ' nothing.
                If Not Locked AndAlso Info.Column IsNot Nothing AndAlso Info.RowHandle = TempView.FocusedRowHandle Then
                    Dim ColumnIndex As String = Info.Column.Name
                    If m_LockReasons.ContainsKey(ColumnIndex) AndAlso m_LockReasons(ColumnIndex) <> "" Then
                        ' A CellToolTipInfo built from the row handle and column identifies the
                        ' cell, so moving to another cell counts as a new tooltip target.
                        e.Info = New ToolTipControlInfo(New CellToolTipInfo(Info.RowHandle, Info.Column, "cell"), m_LockReasons(ColumnIndex))
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Passes the width through the inherited ScaleWidth and returns its result.
        ''' </summary>
        Private Function ScaledWidth(ByVal X As Integer) As Integer
            Return ScaleWidth(X)
        End Function

    End Class
End Namespace
