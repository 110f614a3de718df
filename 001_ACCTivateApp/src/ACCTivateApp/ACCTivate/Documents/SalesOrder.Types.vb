' Builds the SQL that sets an order's workflow status, holds the customer and ship-to recordsets
' an order reads, and manages the lots under one sales order detail line. SalesOrderDetailLots
' loads its lots from the order's shared lot DataTable and keeps a GUID index. Lots that leave the
' list are kept in LotsMarkedForDeletion so their statements are still generated. A lot's Deleted
' event calls Remove, and OnCollectionChanged then updates the index and the deletion list.
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ADODB
Imports System.Runtime.CompilerServices

Namespace ACCTivateApp.ACCTivate.Documents
    Partial Public Class SalesOrder
        Implements INotifyPropertyChanged
        Implements IBusinessLogicObject
        Implements ISalesOrder

        ''' <summary>
        ''' Returns an UPDATE statement for tbOrders. Single quotes in the status are doubled, so
        ''' O'K is written as 'O''K'. WhereClause is inserted verbatim, and an empty WhereClause
        ''' produces no WHERE, so the statement would update every row of tbOrders.
        ''' </summary>
        Public Shared Function GetUpdateGUIDOrderWorkFlowStatusSQL(ByVal Session As Session, _
                                                                   ByVal NewGUIDOrderWorkFlowStatus As String, _
                                                                   ByVal WhereClause As String) As String
            ' Read once, so UpdatedDate and WorkFlowStatusDate get exactly the same timestamp.
            Dim SQLNow As String = Now.ToSQLDateTime()
            Return " UPDATE tbOrders SET GUIDOrderWorkFlowStatus = '" & Replace(NewGUIDOrderWorkFlowStatus, "'", "''") & "', " & _
                        "[UpdatedBy] = " & DBQuote(Session.User.LogonID, True) & ", " & _
                        "[UpdatedDate] = '" & SQLNow & "', " & _
                        "[WorkFlowStatusChangedBy] = " & DBQuote(Session.User.LogonID, True) & ", " & _
                        "[WorkFlowStatusDate] = '" & SQLNow & "'" & _
                        If(WhereClause = "", "", " WHERE " & WhereClause)
        End Function

        Public NotInheritable Class OrdType
        End Class

        Public NotInheritable Class WorkFlowStatus
        End Class

        Public NotInheritable Class OriginTypeDef
        End Class

        Partial Friend Class CustomerRecords
            ''' <summary>
            ''' Any of these can be Nothing, for example when only part of the customer data was
            ''' loaded; Close checks each one before closing it.
            ''' </summary>
            Public rsCustomer As ADODB.Recordset
            Public rsShip As ADODB.Recordset
            Public rsShipInfo As ADODB.Recordset
            Public rsCustomerInfo As ADODB.Recordset
            Public rsCustomerNotes As ADODB.Recordset
            Public rsShipToNotes As ADODB.Recordset
            Public rsCustomerContact As ADODB.Recordset
            Public rsContact As ADODB.Recordset

            ''' <summary>
            ''' Closes each of the eight recordsets that has been assigned. The fields keep their
            ''' references afterwards.
            ''' </summary>
            Public Sub Close()
                If rsCustomer IsNot Nothing Then CloseRecordset(rsCustomer)
                If rsShip IsNot Nothing Then CloseRecordset(rsShip)
                If rsCustomerInfo IsNot Nothing Then CloseRecordset(rsCustomerInfo)
                If rsShipInfo IsNot Nothing Then CloseRecordset(rsShipInfo)
                If rsCustomerNotes IsNot Nothing Then CloseRecordset(rsCustomerNotes)
                If rsShipToNotes IsNot Nothing Then CloseRecordset(rsShipToNotes)
                If rsCustomerContact IsNot Nothing Then CloseRecordset(rsCustomerContact)
                If rsContact IsNot Nothing Then CloseRecordset(rsContact)
            End Sub

            ''' <summary>
            ''' OrElse binds more loosely than AndAlso, so this is true when rsShip has no rows, or
            ''' when all six listed fields of the current row are empty. Appending "" turns a DBNull
            ''' value into "". rsShip must be assigned before this is read.
            ''' </summary>
            Public ReadOnly Property ShipToIsBlank As Boolean
                Get
                    Return rsShip.RecordCount = 0 OrElse _
                        rsShip.Fields("Attn").Value & "" = "" AndAlso _
                        rsShip.Fields("Address1").Value & "" = "" AndAlso _
                        rsShip.Fields("Address2").Value & "" = "" AndAlso _
                        rsShip.Fields("City").Value & "" = "" AndAlso _
                        rsShip.Fields("State").Value & "" = "" AndAlso _
                        rsShip.Fields("Country").Value & "" = ""
                End Get
            End Property

        End Class

    End Class

    Partial Public Class SalesOrderDetailLots
        Inherits ObservableBindingList(Of SalesOrderDetailLot)
        Implements ISalesOrderDetailLots
        ''' <summary>
        ''' Holds lots that are no longer in the list but still need statements. It is filled from
        ''' deleted rows in the constructor and from removals in OnCollectionChanged.
        ''' </summary>
        Friend LotsMarkedForDeletion As List(Of SalesOrderDetailLot)
        ''' <summary>
        ''' Maps a lot's GUID to the lot. Only OnCollectionChanged keeps it in step with the list.
        ''' </summary>
        Private m_LotsByGUIDOrderDetailLot As Dictionary(Of Guid, SalesOrderDetailLot)
        Friend Property SalesOrderDetail As SalesOrderDetail

        ''' <summary>
        ''' Loads the lots whose GUIDOrderDetail matches this detail's GUID. The view's state filter
        ''' includes Deleted rows, so rows deleted before loading go into LotsMarkedForDeletion
        ''' instead of the visible list.
        ''' </summary>
        Friend Sub New(ByVal SalesOrderDetail As SalesOrderDetail)
            ' Both collections must exist before the loop, because each Add runs
            ' OnCollectionChanged, which writes to the dictionary.
            LotsMarkedForDeletion = New List(Of SalesOrderDetailLot)
            m_LotsByGUIDOrderDetailLot = New Dictionary(Of Guid, SalesOrderDetailLot)
            Me.SalesOrderDetail = SalesOrderDetail

            Dim DLotTable As Data.DataTable = SalesOrderDetail.SalesOrder.SalesOrderDetailLotTable
            ' The view is sorted on GUIDOrderDetail because FindRows searches the sort column.
            Dim DView As DataView = New DataView(DLotTable, "", "GUIDOrderDetail", _
                                                 DataViewRowState.Added Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Unchanged Or DataViewRowState.Deleted)
            ' When no rows match, FindRows returns an empty array, UBound gives -1, and the loop
            ' does not run.
            Dim DRows() As DataRowView = DView.FindRows(Common.StringToDBGUID(SalesOrderDetail.DataRow.Value("GUIDOrderDetail")))
            For I As Int32 = 0 To UBound(DRows)
                Dim DRow As DataRow = DRows(I).Row
                Dim Lot As New SalesOrderDetailLot(SalesOrderDetail, DRow)
                If DRow.RowState = DataRowState.Deleted Then
                    LotsMarkedForDeletion.Add(Lot)
                Else
                    Add(Lot)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Appends statements for the marked lots first, then for each lot still in the list, in
        ''' list order.
        ''' </summary>
        Public Sub GenerateUpdateStatements(ByVal Statements As Collections.ArrayList)
            For Each Lot As SalesOrderDetailLot In LotsMarkedForDeletion
                Lot.GenerateUpdateStatements(Statements)
            Next
            For Each Lot As SalesOrderDetailLot In Me
                Lot.GenerateUpdateStatements(Statements)
            Next
        End Sub

        ''' <summary>
        ''' Add fires OnCollectionChanged, which hooks the lot's Deleted event and indexes it.
        ''' Dictionary.Add throws if another lot already has the same GUID.
        ''' </summary>
        Friend Function CreateSalesOrderDetailLot(ByVal ParentSalesOrderDetail As SalesOrderDetail) As SalesOrderDetailLot
            Dim Lot As New SalesOrderDetailLot(ParentSalesOrderDetail)
            Add(Lot)
            Return Lot
        End Function

        ''' <summary>
        ''' Runs when a lot raises Deleted. Remove then leads into the Remove branch of
        ''' OnCollectionChanged.
        ''' </summary>
        Private Sub HandleLotDeleted(ByVal Lot As SalesOrderDetailLot)
            Remove(Lot)
        End Sub

        ''' <summary>
        ''' The base is called first, then the index and deletion list are updated. On Add, each new
        ''' lot is hooked and indexed. On Remove or Reset, a lot that InDatabase reports as stored
        ''' is recorded once for deletion, and its index entry is removed. Delete is called only
        ''' when the lot is not already MarkedAsDeleted, so a lot removed through its own Deleted
        ''' event is not deleted a second time.
        ''' </summary>
        Protected Overrides Sub OnCollectionChanged(ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
            MyBase.OnCollectionChanged(e)
            Select Case e.Action
                Case Collections.Specialized.NotifyCollectionChangedAction.Add
                    For Each DetailLot As SalesOrderDetailLot In e.NewItems
                        AddHandler DetailLot.Deleted, AddressOf HandleLotDeleted
                        m_LotsByGUIDOrderDetailLot.Add(Common.ToGuid(DetailLot.GUIDOrderDetailLot), DetailLot)
                    Next
                Case Collections.Specialized.NotifyCollectionChangedAction.Remove, Collections.Specialized.NotifyCollectionChangedAction.Reset
                    If Not e.OldItems Is Nothing Then
                        For Each DetailLot As SalesOrderDetailLot In e.OldItems
                            If DetailLot.InDatabase Then
                                If Not LotsMarkedForDeletion.Contains(DetailLot) Then
                                    LotsMarkedForDeletion.Add(DetailLot)
                                End If
                            End If
                            ' Found by value: a deleted lot's row can no longer be read for its GUID.
                            For Each Pair In m_LotsByGUIDOrderDetailLot.Where(Function(p) p.Value Is DetailLot).ToList
                                m_LotsByGUIDOrderDetailLot.Remove(Pair.Key)
                            Next
                            If Not DetailLot.MarkedAsDeleted Then DetailLot.Delete()
                        Next
                    End If
                    ' On Reset the index is cleared and rebuilt from the lots still in the list,
                    ' whether or not OldItems was supplied.
                    If e.Action = Collections.Specialized.NotifyCollectionChangedAction.Reset Then
                        m_LotsByGUIDOrderDetailLot.Clear()
                        For Each DetailLot As SalesOrderDetailLot In Me
                            m_LotsByGUIDOrderDetailLot.Add(Common.ToGuid(DetailLot.GUIDOrderDetailLot), DetailLot)
                        Next
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Returns Nothing when the GUID is not indexed.
        ''' </summary>
        Public Function FindByGUIDOrderDetailLot(ByVal GUIDOrderDetailLot As Guid) As SalesOrderDetailLot
            If m_LotsByGUIDOrderDetailLot.ContainsKey(GUIDOrderDetailLot) Then
                Return m_LotsByGUIDOrderDetailLot(GUIDOrderDetailLot)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Interface form of the lookup; converts the string with Common.ToGuid and then uses the
        ''' Guid overload.
        ''' </summary>
        Private Function FindByGUIDOrderDetailLot(ByVal GUIDOrderDetailLot As String) As ISalesOrderDetailLot Implements ISalesOrderDetailLots.FindByGUIDOrderDetailLot
            Return FindByGUIDOrderDetailLot(Common.ToGuid(GUIDOrderDetailLot))
        End Function

        ''' <summary>
        ''' Exposes the list's Count through the interface.
        ''' </summary>
        Private ReadOnly Property Count1 As Integer Implements ISalesOrderDetailLots.Count
            Get
                Return Me.Count
            End Get
        End Property

        ''' <summary>
        ''' Exposes the base indexer, typed as the interface.
        ''' </summary>
        Private ReadOnly Property Item1(ByVal LotIndex As Integer) As ISalesOrderDetailLot Implements ISalesOrderDetailLots.Item
            Get
                Return MyBase.Item(LotIndex)
            End Get
        End Property

        ''' <summary>
        ''' Scans the list in order and returns the first lot whose LotNumber matches, ignoring case
        ''' with the invariant culture. Returns Nothing when no lot matches.
        ''' </summary>
        Public Function FindLotSerial(ByVal LotSerial As String) As SalesOrderDetailLot
            For Each Lot As SalesOrderDetailLot In Me
                If String.Equals(Lot.LotNumber(), LotSerial, StringComparison.InvariantCultureIgnoreCase) Then
                    Return Lot
                End If
            Next
            Return Nothing
        End Function

        Private Function FindLotSerial1(ByVal LotSerial As String) As ISalesOrderDetailLot Implements ISalesOrderDetailLots.FindLotSerial
            Return FindLotSerial(LotSerial)
        End Function


    End Class

End Namespace
