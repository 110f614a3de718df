' Holds the line items of one sales order as an observable binding list, built from the order's
' detail table either as the top-level lines or as the children of one parent detail. Rows marked
' deleted, or judged never saved, go into a separate deletion list instead of the visible list,
' and both lists feed GenerateUpdateStatements. OnCollectionChanged keeps a GUID-to-detail
' dictionary and the event handlers in step with adds and removes. It also moves removed details
' that exist in the database into the deletion list. A detail's Deleted event removes it from the
' list and renumbers the lines of the whole order.
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents

Partial Public Class SalesOrderDetails
    Inherits ObservableBindingList(Of Documents.SalesOrderDetail)
    Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrderDetails

    ''' <summary>
    ''' Relays each Changed event raised by a detail in this list, through HandleDetailChanged.
    ''' </summary>
    Public Event Changed(ByVal Detail As Documents.SalesOrderDetail)

    ''' <summary>
    ''' Builds the children of one parent detail. Every row must share the first row's component
    ''' level and parent GUID, and must belong to the order's business activity when GUIDIssue is
    ''' set, or else to the order itself. Any mismatch throws.
    ''' </summary>
    Friend Sub New(ByVal SalesOrder As Documents.SalesOrder, ByVal ParentDetail As Documents.SalesOrderDetail, ByVal GUIDOrderParentDetail As Guid, ByVal Index As Documents.SalesOrderDetail.DetailIndex)
        MyBase.New()

        Me.SalesOrder = SalesOrder

        ' SalesOrder is already set before this exit, so an empty parent GUID still gives a
        ' usable, empty list.
        If GUIDOrderParentDetail.Equals(Guid.Empty) Then Exit Sub

        Dim TheseDetailRows As List(Of DataRow) = Index.GetDetails(GUIDOrderParentDetail)
        If TheseDetailRows IsNot Nothing AndAlso TheseDetailRows.Count > 0 Then
            Dim ComponentLevel As Integer = CInt(Common.ZeroIfNull(TheseDetailRows(0).Value("ComponentLevel")))
            Dim GUIDParentOrderDetail As String = CStr(Common.DBGUIDToString(TheseDetailRows(0).Value("GUIDParentOrderDetail")) & "")
            For Each DetailRow As DataRow In TheseDetailRows
                If SalesOrder.GUIDIssue <> "" Then
                    If Common.DBGUIDToString(DetailRow.Value("GUIDIssue")) & "" <> SalesOrder.GUIDIssue Then Throw New ACCTivateException("Recordset contains details that are not part of the same Business Activity.")
                Else
                    ' Rows whose GUIDOrder is null pass this check.
                    If Not IsDBNull(DetailRow.Value("GUIDOrder")) AndAlso Common.DBGUIDToString(DetailRow.Value("GUIDOrder")) & "" <> SalesOrder.GUIDOrder Then Throw New ACCTivateException("Recordset contains details that are not part of the same sales order.")
                End If
                If Common.ZeroIfNull(DetailRow.Value("ComponentLevel")) <> ComponentLevel Then Throw New ACCTivateException("Recordset contains details that have different component levels.")
                If Common.DBGUIDToString(DetailRow.Value("GUIDParentOrderDetail")) & "" <> GUIDParentOrderDetail Then Throw New ACCTivateException("Recordset contains details that have different parent order details.")
                Dim ThisDetail As Documents.SalesOrderDetail = SalesOrder.InstantiateSalesOrderDetailFromRow(ParentDetail, DetailRow, Index)
                ' A row with a null GUIDOrder whose instantiated detail also has an empty
                ' GUIDOrder counts as never saved, so it is kept out of the visible list.
                Dim NotInDatabase As Boolean = (IsDBNull(DetailRow("GUIDOrder")) AndAlso ThisDetail.GUIDOrder.IsEmpty)
                If DetailRow.MarkedAsDeleted OrElse NotInDatabase Then
                    DetailsMarkedForDeletion.Add(ThisDetail)
                Else
                    Me.Add(ThisDetail)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds the top-level list from the whole detail table. Only rows with a null or zero
    ''' ComponentLevel are taken here; child rows come through the other constructor.
    ''' </summary>
    Friend Sub New(ByVal SalesOrder As Documents.SalesOrder)
        MyBase.New()

        Me.SalesOrder = SalesOrder

        Dim ThisDetail As Documents.SalesOrderDetail

        Dim Index As New Documents.SalesOrderDetail.DetailIndex(SalesOrder.SalesOrderDetailTable)
        Dim DetailRows As List(Of DataRow) = Index.GetDetails()
        If DetailRows IsNot Nothing Then
            For DetailRowNum As Integer = 0 To DetailRows.Count - 1
                Dim DetailRow As DataRow = DetailRows(DetailRowNum)

                If IsDBNull(DetailRow.Value("ComponentLevel")) OrElse DetailRow.Value("ComponentLevel") = 0 Then 'only want parents at this time(we fetch all the bom detiails up in Salesorderdetail new)
                    ThisDetail = SalesOrder.InstantiateSalesOrderDetailFromRow(Nothing, DetailRow, Index)
                    ' This test differs from the child constructor: a row with a null GUIDOrder is
                    ' set aside only when the order number is not empty.
                    Dim NotInDatabase As Boolean = (IsDBNull(DetailRow("GUIDOrder")) AndAlso (Not SalesOrder.OrderNumber.IsEmpty))
                    If DetailRow.MarkedAsDeleted OrElse NotInDatabase Then
                        DetailsMarkedForDeletion.Add(ThisDetail)
                    Else
                        Me.Add(ThisDetail)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Visible details append their statements first, then the set-aside ones, all into the same
    ''' Statements list.
    ''' </summary>
    Friend Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
        For Each SalesOrderDetail As Documents.SalesOrderDetail In Me
            SalesOrderDetail.GenerateUpdateStatements(Statements)
        Next
        For Each SalesOrderDetail As Documents.SalesOrderDetail In DetailsMarkedForDeletion
            SalesOrderDetail.GenerateUpdateStatements(Statements)
        Next
    End Sub

    ''' <summary>
    ''' Adding the detail runs OnCollectionChanged, which hooks its events and registers its GUID
    ''' for lookup.
    ''' </summary>
    Friend Function CreateSalesOrderDetail(ByVal ParentSalesOrderDetail As Documents.SalesOrderDetail) As Documents.SalesOrderDetail
        Dim NewDetail As Documents.SalesOrderDetail = Me.SalesOrder.InstantiateSalesOrderDetail(ParentSalesOrderDetail)
        Me.Add(NewDetail)
        Return NewDetail
    End Function

    ''' <summary>
    ''' Private, so the count is reachable only through the interface.
    ''' </summary>
    Private ReadOnly Property Count As Integer Implements ACCTivateAppInterfaces.ISalesOrderDetails.Count
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' The base call comes first, so listeners are notified before the dictionary and handlers are
    ''' updated.
    ''' </summary>
    Protected Overrides Sub OnCollectionChanged(ByVal e As NotifyCollectionChangedEventArgs)
        MyBase.OnCollectionChanged(e)
        Dim ThisDetail As Documents.SalesOrderDetail
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add
                For Each ThisDetail In e.NewItems
                    AddHandler ThisDetail.Deleted, AddressOf HandleDetailDeleted
                    AddHandler ThisDetail.Changed, AddressOf HandleDetailChanged
                    ' Dictionary.Add throws on a duplicate key, so adding a detail whose GUID is
                    ' already registered fails here.
                    m_DetailsByGUIDOrderDetail.Add(ThisDetail.GUIDOrderDetail.ToGuid, ThisDetail)
                Next
            Case NotifyCollectionChangedAction.Remove, NotifyCollectionChangedAction.Reset
                ' A Reset may carry no old items, and then nothing is cleaned up.
                If e.OldItems Is Nothing Then Exit Sub
                For Each ThisDetail In e.OldItems
                    ' Found by value: a deleted detail's row can no longer be read for its GUID.
                    For Each Pair In m_DetailsByGUIDOrderDetail.Where(Function(p) p.Value Is ThisDetail).ToList
                        m_DetailsByGUIDOrderDetail.Remove(Pair.Key)
                    Next
                    ' Only details already in the database are kept for deletion statements. The
                    ' Contains check stops one detail from being listed twice.
                    If ThisDetail.InDatabase Then
                        If Not DetailsMarkedForDeletion.Contains(ThisDetail) Then DetailsMarkedForDeletion.Add(ThisDetail)
                    End If
                    ' Removing a detail from the list also deletes it, unless it is already marked
                    ' deleted or has no GUIDOrder.
                    If Not ThisDetail.MarkedAsDeleted AndAlso ThisDetail.GUIDOrder <> "" Then ThisDetail.Delete()
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Handles a detail's Deleted event by taking the detail out of this list and renumbering.
    ''' </summary>
    Private Sub HandleDetailDeleted(ByVal Detail As Documents.SalesOrderDetail)
        Me.Remove(Detail)
        Call Renumber()

    End Sub

    Friend Sub Renumber(ByVal Optional StartIndex As Integer = 0)
        'start index is zero based
        'this should be called when the line numbers change

        Dim AllDetails As New List(Of Documents.SalesOrderDetail)

        For Each ThisDetail As Documents.SalesOrderDetail In SalesOrder.SalesOrderDetails
            AllDetails.Add(ThisDetail)
        Next

        AllDetails.Sort(Function(X, Y) CInt2(X.LineNumber, -1).Value.CompareTo(CInt2(Y.LineNumber, -1)))

        'just change all of them from the start index down. If Bom clicked most lines will change if addline 1 or a few line will change
        For RCnt As Integer = StartIndex To AllDetails.Count - 1
            AllDetails.Item(RCnt).LineNumber = RCnt + 1
        Next

    End Sub

    Private Sub HandleDetailChanged(ByVal Detail As Documents.SalesOrderDetail)
        RaiseEvent Changed(Detail)
    End Sub

    ''' <summary>
    ''' Exposed only through the interface, where it serves as both Item and Index.
    ''' </summary>
    Private ReadOnly Property Item(ByVal DetailIndex As Integer) As ISalesOrderDetail Implements ACCTivateAppInterfaces.ISalesOrderDetails.Item, ACCTivateAppInterfaces.ISalesOrderDetails.Index
        Get
            Return MyBase.Item(DetailIndex)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for an unregistered GUID, which includes details already removed from the
    ''' list.
    ''' </summary>
    Public Function FindByGUIDOrderDetail(ByVal GUIDOrderDetail As System.Guid) As SalesOrderDetail
        If m_DetailsByGUIDOrderDetail.ContainsKey(GUIDOrderDetail) Then
            Return m_DetailsByGUIDOrderDetail.Item(GUIDOrderDetail)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Converts the string with ToGuid and delegates to the Guid overload.
    ''' </summary>
    Private Function FindByGUIDOrderDetail(ByVal GUIDOrderDetail As String) As ISalesOrderDetail Implements ACCTivateAppInterfaces.ISalesOrderDetails.FindByGUIDOrderDetail
        Return Me.FindByGUIDOrderDetail(GUIDOrderDetail.ToGuid)
    End Function

    ''' <summary>
    ''' Looks only at this list, unlike Renumber. Details with no line number are skipped, and an
    ''' empty list gives 0.
    ''' </summary>
    Public ReadOnly Property HighLineNumber() As Integer
        Get
            'loop all details and get highest line number in detail
            Dim HighestLineNumber As Integer = 0
            For Each SalesOrderDetail As SalesOrderDetail In Me
                If SalesOrderDetail.LineNumber IsNot Nothing Then
                    HighestLineNumber = Math.Max(SalesOrderDetail.LineNumber, HighestLineNumber)
                End If
            Next

            Return HighestLineNumber
        End Get
    End Property
    ''' <summary>
    ''' Binding-driven adds go through the order's CreateSalesOrderDetail rather than constructing
    ''' an item directly.
    ''' </summary>
    Public Overrides Function AddNew() As Object
        Return Me.SalesOrder.CreateSalesOrderDetail
    End Function
#Region " Code for Order Details "

    Private SalesOrder As Documents.SalesOrder
    ''' <summary>
    ''' Details that are not shown but must still produce update statements.
    ''' </summary>
    Private DetailsMarkedForDeletion As New Generic.List(Of Documents.SalesOrderDetail)
    ''' <summary>
    ''' Filled and emptied only by OnCollectionChanged.
    ''' </summary>
    Private m_DetailsByGUIDOrderDetail As New Generic.Dictionary(Of Guid, Documents.SalesOrderDetail)

#End Region

End Class

End Namespace
