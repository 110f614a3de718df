' Holds the sales order details that share one component level and one parent detail, loading them
' from rows returned by a detail index. Details still in use sit in Details, while details whose
' rows were flagged as deleted, or that were removed after being saved, move to
' DetailsMarkedForDeletion. GenerateUpdateStatements walks both lists so the database is updated
' for kept details and cleaned up for removed ones. Add wires each detail's Deleted and Changed
' events back to this collection, which moves deleted details and re-raises changes. Enumeration,
' Count and the indexer see only the details still in use.
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.Documents
    Public Class SalesOrderDetails

        Implements IEnumerable
        Implements ACCTivateAppInterfaces.ISalesOrderDetails

        ''' <summary>
        ''' Owning order, used to validate loaded rows and to instantiate every detail this
        ''' collection holds.
        ''' </summary>
        Private SalesOrder As SalesOrder
        Private Details As List(Of SalesOrderDetail)
        ''' <summary>
        ''' Details no longer enumerated but still needing statements. Removal paths add only
        ''' details with InDatabase set, while loading adds every row flagged as deleted.
        ''' </summary>
        Private DetailsMarkedForDeletion As List(Of SalesOrderDetail)


        ''' <summary>
        ''' Re-raised from the Changed event of each detail passed through Add.
        ''' </summary>
        Public Event Changed(Detail As SalesOrderDetail)

#Region "Loading and Saving"

        ''' <summary>
        ''' Loads the children of one parent detail. The first row's component level and parent act
        ''' as the reference every other row must match, so a first row at level 1 followed by a row
        ''' at level 2 throws.
        ''' </summary>
        Friend Sub New(SalesOrder As SalesOrder, GUIDOrderParentDetail As Guid, Index As SalesOrderDetail.DetailIndex)
            MyBase.New()

            Dim DetailList As List(Of DataRow)
            Dim ComponentLevel As Integer
            Dim ParentOrderDetail As String

            Details = New List(Of SalesOrderDetail)
            DetailsMarkedForDeletion = New List(Of SalesOrderDetail)
            Me.SalesOrder = SalesOrder

            '**************************************************************************************
            'Get the details from the index (we do this now because we need information from
            'the data row in order to create child orders.
            '**************************************************************************************
            DetailList = Index.GetDetails(GUIDOrderParentDetail)

            ' An empty or missing row list leaves the collection empty without throwing.
            If Not DetailList Is Nothing AndAlso DetailList.Count > 0 Then
                ' A null ComponentLevel counts as 0 here and in the per-row check, so null and 0
                ' rows may be mixed.
                ComponentLevel = Convert.ToInt32(Common.ZeroIfNull(DetailList(0).Value("ComponentLevel")))
                ' Appending "" turns a Nothing result into an empty string, so rows without a
                ' parent compare as equal.
                ParentOrderDetail = Common.DBGUIDToString(DetailList(0).Value("GUIDParentOrderDetail")) & ""

                For Each DetailRow As DataRow In DetailList

                    '********************************************************************************
                    'Validate the data in the recordset to ensure that all of the details are
                    'for the original sales order.  We don't want to try to load details from
                    'different sales orders into the same recordset.
                    '********************************************************************************
                    If SalesOrder.GUIDIssue <> "" Then
                        ' When the order has an issue GUID, rows are matched by issue, not by
                        ' order, so any row sharing that issue passes.
                        If Common.DBGUIDToString(DetailRow.Value("GUIDIssue")) & "" <> SalesOrder.GUIDIssue Then
                            Throw New ACCTivateException("Recordset contains details that are not part of the same Business Activity.")
                        End If
                    Else
                        ' Rows whose GUIDOrder is null are accepted without comparison.
                        If Not IsDBNull(DetailRow.Value("GUIDOrder")) AndAlso Common.DBGUIDToString(DetailRow.Value("GUIDOrder")) & "" <> SalesOrder.GUIDOrder Then
                            Throw New ACCTivateException("Recordset contains details that are not part of the same sales order.")
                        End If
                    End If

                    If Common.ZeroIfNull(DetailRow.Value("ComponentLevel")) <> ComponentLevel Then
                        Throw New ACCTivateException("Recordset contains details that have different component levels.")
                    End If

                    If Common.DBGUIDToString(DetailRow.Value("GUIDParentOrderDetail")) & "" <> ParentOrderDetail Then
                        Throw New ACCTivateException("Recordset contains details that have different parent order details.")
                    End If

                    '********************************************************************************
                    'Instantiate the detail from this data row 
                    '********************************************************************************
                    Dim Detail As SalesOrderDetail = SalesOrder.InstantiateSalesOrderDetailFromRow(DetailRow, Index)
                    ' Rows already flagged as deleted skip Add, so they get no event handlers and
                    ' never show up in enumeration or Count.
                    If DetailRow.MarkedAsDeleted Then
                        DetailsMarkedForDeletion.Add(Detail)
                    Else
                        Add(Detail)
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Loads the top-level details. It builds its own index over the order's detail table, asks
        ''' for rows with no parent, and keeps only rows whose level is null or 0. Unlike the other
        ''' constructor, it runs no order or parent checks.
        ''' </summary>
        Friend Sub New(SalesOrder As SalesOrder)
            MyBase.New()
            Details = New List(Of SalesOrderDetail)
            DetailsMarkedForDeletion = New List(Of SalesOrderDetail)
            Me.SalesOrder = SalesOrder
            Dim Index As New SalesOrderDetail.DetailIndex(SalesOrder.SalesOrderDetailTable)

            Dim DetailRowList As List(Of DataRow) = Index.GetDetails(Nothing)
            If Not DetailRowList Is Nothing Then
                For I As Integer = 0 To DetailRowList.Count - 1
                    Dim DetailRow As DataRow
                    DetailRow = DetailRowList(I)

                    If IsDBNull(DetailRow.Value("ComponentLevel")) OrElse DetailRow.Value("ComponentLevel") = 0 Then
                        Dim Detail As SalesOrderDetail = SalesOrder.InstantiateSalesOrderDetailFromRow(DetailRow, Index)
                        If DetailRow.MarkedAsDeleted Then
                            DetailsMarkedForDeletion.Add(Detail)
                        Else
                            Add(Detail)
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Live details append their statements first, then pending deletions, all into the
        ''' caller's shared list in that order.
        ''' </summary>
        Friend Sub GenerateUpdateStatements(Statements As ArrayList)
            For Each Detail As SalesOrderDetail In Me
                Detail.GenerateUpdateStatements(Statements)
            Next

            For Each Detail As SalesOrderDetail In DetailsMarkedForDeletion
                Detail.GenerateUpdateStatements(Statements)
            Next
        End Sub

#End Region

        '******************************************************************************************
        'Implement IEnumerable so that we can iterate through all of the details
        '******************************************************************************************
#Region "Enumerators"

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Details.GetEnumerator
        End Function
#End Region

#Region "Create, Add, Remove, Clear"
        '******************************************************************************************
        'Create a new, empty detail
        '******************************************************************************************
        Friend Function CreateSalesOrderDetail(ParentSalesOrderDetail As SalesOrderDetail) As SalesOrderDetail

            Dim Detail As SalesOrderDetail
            ' The order builds the detail under the given parent, and Add hooks up its events so
            ' later deletes and changes reach this collection.
            Detail = SalesOrder.InstantiateSalesOrderDetail(ParentSalesOrderDetail)
            Add(Detail)
            Return Detail
        End Function


        Private Sub Add(Detail As SalesOrderDetail)
            ' Without these handlers, a detail deleting itself would stay in Details and would
            ' never be queued for a database delete.
            AddHandler Detail.Deleted, AddressOf HandleDetailDeleted
            AddHandler Detail.Changed, AddressOf HandleDetailChanged
            Details.Add(Detail)
        End Sub

        ''' <summary>
        ''' Details never saved are simply dropped, since there is no stored row to delete.
        ''' </summary>
        Private Sub HandleDetailDeleted(Detail As SalesOrderDetail)
            Details.Remove(Detail)
            If Detail.InDatabase Then
                DetailsMarkedForDeletion.Add(Detail)
            End If
        End Sub

        Private Sub HandleDetailChanged(Detail As SalesOrderDetail)
            RaiseEvent Changed(Detail)
        End Sub

        ''' <summary>
        ''' Empties the live list. Only details already in the database are kept for delete
        ''' statements, and unsaved ones are discarded.
        ''' </summary>
        Friend Sub Clear()
            For Each Detail As SalesOrderDetail In Details
                If Detail.InDatabase Then
                    DetailsMarkedForDeletion.Add(Detail)
                End If
            Next

            Details.Clear()
        End Sub

        ''' <summary>
        ''' Same outcome as a detail raising Deleted, but started by the caller instead of the
        ''' detail.
        ''' </summary>
        Friend Sub Remove(Detail As SalesOrderDetail)
            Details.Remove(Detail)
            If Detail.InDatabase Then
                DetailsMarkedForDeletion.Add(Detail)
            End If
        End Sub
#End Region

        '******************************************************************************************
        'Implement properties such as indexer 
        '******************************************************************************************

#Region "Properties"
        Public ReadOnly Property Count As Integer
            Get
                Return Details.Count
            End Get
        End Property

        '******************************************************************************************
        'IndexOf needs to be the perperty that is default so that we can do foredan stuff with 
        'the class
        '******************************************************************************************
        Default Public ReadOnly Property Index(DetailIndex As Integer) As SalesOrderDetail
            Get
                ' DetailIndex is a zero-based position among live details only. An out-of-range
                ' value makes the list throw.
                Return Details.Item(DetailIndex)
            End Get
        End Property

        Private ReadOnly Property ISalesOrderDetailIndex(DetailIndex As Integer) As ACCTivateAppInterfaces.ISalesOrderDetail Implements ACCTivateAppInterfaces.ISalesOrderDetails.Index
            Get
                ' Exposes the same indexer through the interface type by delegating to the default
                ' property.
                Return Index(DetailIndex)
            End Get
        End Property
        Private Function GetEnumerator1() As IEnumerator(Of SalesOrderDetail) Implements IEnumerable(Of SalesOrderDetail).GetEnumerator
            ' Returns the live list's enumerator, so deleted details are skipped here too.
            Return Details.GetEnumerator
        End Function

#End Region

    End Class
End Namespace
