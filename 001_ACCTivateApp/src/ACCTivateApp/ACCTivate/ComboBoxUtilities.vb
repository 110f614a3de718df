' Fills DevExpress combo boxes with StandardItem entries built from DataTable rows, always
' starting with a blank item so the selection can be cleared. Rows are filtered by an active
' column, yet the row matching the current GUID or ID is kept even when inactive, and the matching
' item is then selected. Users, branches and warehouses are thin wrappers that supply a table and
' column names; users come from a tbAccess query, branches and warehouses from User.Company.
Imports DevExpress.XtraEditors

Namespace ACCTivateApp.ACCTivate
Public Class ComboBoxUtilities

    Public Shared Sub PopulateItems(Combo As ComboBoxEdit, Table As DataTable, GuidColumn As String, IDColumn As String, DescriptionColumn As String, ActiveColumn As String, Optional ActiveOnly As Boolean = True, Optional GuidValue As Guid? = Nothing, Optional ByVal IDValue As String = "")
        PopulateItems(Combo.Properties.Items, Table, GuidColumn, IDColumn, DescriptionColumn, ActiveColumn, ActiveOnly, GuidValue, IDValue)
        ' With both an ID column and an ID value the item is found by ID; otherwise by GUID, where
        ' a Nothing GUID matches the blank top item because its GUID is Nothing too.
        If IDColumn <> "" AndAlso IDValue <> "" Then SetFromId(Combo, IDValue) Else SetFromGuid(Combo, GuidValue)
    End Sub
    Public Shared Sub PopulateItems(Items As DevExpress.XtraEditors.Controls.ComboBoxItemCollection, Table As DataTable, GuidColumn As String, IDColumn As String, DescriptionColumn As String, ActiveColumn As String, Optional ActiveOnly As Boolean = True, Optional GuidValue As Guid? = Nothing, Optional ByVal IDValue As String = "")
        ' EndUpdate sits in Finally so batching ends even if converting a row throws.
        Items.BeginUpdate()
        Try
            Items.Clear()
            Items.Add(New StandardItem()) ' Add blank space at top of combo for unselecting
            If Table IsNot Nothing Then
                For Each Row As DataRow In Table.Rows
                    ' A row is kept when all rows are wanted, it is active, or it matches the
                    ' given GUID or the given ID ignoring case; with ActiveOnly True, an inactive
                    ' row matching GuidValue is still added so the current value can show.
                    If (Not ActiveOnly) _
                            OrElse (ActiveColumn <> "" AndAlso CBool(Row(ActiveColumn))) _
                            OrElse (GuidValue.HasValue AndAlso GuidColumn <> "" AndAlso GuidValue.Value.Equals(Row(GuidColumn))) _
                            OrElse (IDValue <> "" AndAlso IDColumn <> "" AndAlso IDValue.Equals(Common.CStr2(Row(IDColumn)), StringComparison.CurrentCultureIgnoreCase)) Then
                        Items.Add(New StandardItem(Row, GuidColumn, IDColumn, DescriptionColumn))
                    End If
                Next
            End If
        Finally
            Items.EndUpdate()
        End Try

    End Sub
    Public Shared Sub PopulateUsers(User As User, Combo As ComboBoxEdit, Optional ActiveOnly As Boolean = True, Optional GUIDAccess As Guid? = Nothing, Optional ByVal ID As String = "", Optional DisplayID As Boolean = False)
        ' DisplayID passes an empty description column, so each item's text falls back to its ID;
        ' a Nothing User leaves only the blank item.
        PopulateItems(Combo, If(User Is Nothing, Nothing, AccessTable(User)), "GUIDAccess", "ID", If(DisplayID, "", "Name"), "Active", ActiveOnly, GUIDAccess, ID)
    End Sub
    Public Shared Sub PopulateUsers(User As User, Items As DevExpress.XtraEditors.Controls.ComboBoxItemCollection, Optional ActiveOnly As Boolean = True, Optional GUIDAccess As Guid? = Nothing, Optional ByVal ID As String = "", Optional DisplayID As Boolean = False)
        PopulateItems(Items, If(User Is Nothing, Nothing, AccessTable(User)), "GUIDAccess", "ID", If(DisplayID, "", "Name"), "Active", ActiveOnly, GUIDAccess, ID)
    End Sub
    Public Shared Function AccessTable(User As User, Optional ByVal BlankRow As Boolean = False) As DataTable
        ' The session is disposed when the query returns. BlankRow unions in a row with an empty
        ' ID, which the ORDER BY ID places ahead of non-empty IDs.
        Using Session As Session = User.OpenSession(15)
            Return Session.Connections.ReturnDataTable("SELECT * FROM (SELECT GUIDAccess, ID, Name, Active FROM tbAccess" & If(BlankRow, " UNION SELECT NULL AS GUIDAccess, '' AS ID, '' AS Name, NULL AS Active", "") & ") Items ORDER BY ID", "tbAccess", False)
        End Using
    End Function
    Public Shared Sub PopulateBranches(User As User, Combo As ComboBoxEdit, Optional ActiveOnly As Boolean = True, Optional GUIDBranch As Guid? = Nothing, Optional ByVal BranchID As String = "")
        PopulateItems(Combo, If(User Is Nothing, Nothing, User.Company.Branch), "GUIDBranch", "BranchID", "Description", "Active", ActiveOnly, GUIDBranch, BranchID)
    End Sub
    Public Shared Sub PopulateWarehouses(User As User, Combo As ComboBoxEdit, Optional ActiveOnly As Boolean = True, Optional GUIDWarehouse As Guid? = Nothing, Optional ByVal WarehouseID As String = "")
        PopulateItems(Combo, If(User Is Nothing, Nothing, User.Company.Warehouse), "GUIDWarehouse", "WarehouseID", "Description", "Active", ActiveOnly, GUIDWarehouse, WarehouseID)
    End Sub
    ''' <summary>
    ''' Linear search that selects the first item whose GUID matches; with no match the selection is
    ''' cleared. Every item must be a StandardItem for the DirectCast.
    ''' </summary>
    Public Shared Sub SetFromGuid(Combo As ComboBoxEdit, ByVal Value As Guid?)
        For Each Item As Object In CType(Combo.Properties.Items, IEnumerable)
            If DirectCast(Item, StandardItem).GUIDEquals(Value) Then
                Combo.SelectedItem = Item
                Return
            End If
        Next
        Combo.SelectedItem = Nothing
    End Sub
    Public Shared Sub SetFromId(Combo As ComboBoxEdit, ByVal Value As String)
        For Each Item As Object In CType(Combo.Properties.Items, IEnumerable)
            ' Same search by ID, ignoring case in the current culture.
            If DirectCast(Item, StandardItem).IDEquals(Value) Then
                Combo.SelectedItem = Item
                Return
            End If
        Next
        Combo.SelectedItem = Nothing
    End Sub
    ''' <summary>
    ''' One combo entry; an empty column name leaves GUID Nothing and ID or Description empty.
    ''' </summary>
    Public Class StandardItem
        Public GUID As Guid?
        Public ID As String
        Public Description As String

        Public Sub New()
        End Sub
        Public Sub New(GUID As Guid, ID As String, Description As String)
            Me.GUID = GUID
            Me.ID = ID
            Me.Description = Description
        End Sub
        Public Sub New(Row As DataRow, GuidColumn As String, IDColumn As String, DescriptionColumn As String)
            Me.GUID = If(GuidColumn = "", CType(Nothing, Guid?), CType(Common.ToNullableGuid(Row(GuidColumn)), Guid?))
            Me.ID = If(IDColumn = "", "", Common.CStr2(Row(IDColumn)))
            Me.Description = If(DescriptionColumn = "", "", Common.CStr2(Row(DescriptionColumn)))
        End Sub
        Public Overrides Function ToString() As String
            ' Shows Description unless it is Nothing or empty, then ID, then an empty string; ID
            ' "B01" with Description "" displays "B01".
            Return If(If(Description, "") = "", If(ID, ""), If(Description, ""))
        End Function
        Public Function GUIDEquals(Value As Guid?) As Boolean
            ' Both values present compares them; both absent counts as equal; only one present is
            ' unequal.
            Return If(Value.HasValue And GUID.HasValue, Value.Value.Equals(GUID), Not Value.HasValue And Not GUID.HasValue)
        End Function
        Public Function IDEquals(Value As String) As Boolean
            Return Value.Equals(ID, StringComparison.CurrentCultureIgnoreCase)
        End Function

    End Class

End Class
End Namespace
