' Holds the lots picked for one picklist detail line as a bindable list and keeps the parent
' line's picked quantity, weight and length equal to the lot totals. Adding a lot, deleting one,
' or changing a lot's QtyPicked, WeightPicked or LengthPicked each lead to RecomputePicked, which
' pushes fresh totals to the parent. A GUID dictionary mirrors the list for lookups and is kept in
' step by the add and delete overrides. Removed lots that were InDatabase go into
' m_MarkedForDeletion, so GenerateUpdateStatements writes statements for both live and removed
' lots.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports ADODB
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.TaxationAndTariffs
Imports ACCTivateApp.Common
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.Inventory
Imports System.Linq

Namespace ACCTivateApp.ACCTivate.Documents


    Public Class PicklistDetailLots
        Inherits OurObservableBindingList(Of PicklistDetailLot)
        Implements IPicklistDetailLots

        ''' <summary>
        ''' Owning detail line: it receives the rolled-up picked totals and builds the new lots
        ''' handed out by AddNew.
        ''' </summary>
        Private m_Parent As PicklistDetail

        ''' <summary>
        ''' Index of the current lots keyed by their GUID; entries are added in OnCollectionItemAdd
        ''' and removed in OnCollectionItemDelete.
        ''' </summary>
        Private m_LotsByGUIDPicklistDetailLot As New Dictionary(Of Guid, PicklistDetailLot)

        ' Constructor
        '=================================================================================================================================
        Public Sub New(Parent As PicklistDetail)
            m_Parent = Parent
        End Sub
        ''' <summary>
        ''' Appends to the caller's list, live lots first and then the lots queued for deletion, so
        ''' deletion statements come after updates.
        ''' </summary>
        Public Sub GenerateUpdateStatements(Statements As ArrayList)
            For Each Detail In Me
                Detail.GenerateUpdateStatements(Statements)
            Next
            For Each I In m_MarkedForDeletion
                I.GenerateUpdateStatements(Statements)
            Next
        End Sub
        ''' <summary>
        ''' Only lots still in the list are committed; lots queued for deletion are not touched
        ''' here.
        ''' </summary>
        Public Sub AcceptChanges()
            For Each I In Me
                I.AcceptChanges()
            Next
        End Sub
        Protected Overrides Sub OnCollectionItemAdd(Item As PicklistDetailLot)
            MyBase.OnCollectionItemAdd(Item)
            ' Dictionary.Add throws if a lot with the same GUID is already indexed, so each lot's
            ' GUID must be unique within this list.
            m_LotsByGUIDPicklistDetailLot.Add(ToGuid(Item.GUIDPicklistDetailLot), Item)
            AddHandler Item.Deleted, AddressOf HandleDeleted
            AddHandler Item.PropertyChanged, AddressOf HandlePropertyChanged
            RecomputePicked()
        End Sub

        ''' <summary>
        ''' Raised by a lot's Deleted event; totals are recomputed after the removal so the parent
        ''' no longer counts that lot.
        ''' </summary>
        Private Sub HandleDeleted(Item As PicklistDetailLot)
            MyBase.Remove(Item)
            RecomputePicked()
        End Sub

        Private Sub HandlePropertyChanged(Sender As Object, e As PropertyChangedEventArgs)
            ' Any other property change leaves the parent totals alone.
            If e.PropertyName = "QtyPicked" OrElse e.PropertyName = "LengthPicked" OrElse e.PropertyName = "WeightPicked" Then
                RecomputePicked()
            End If
        End Sub
        ''' <summary>
        ''' Each total stays Nothing until some lot has a value, so for QtyPicked values 2, Nothing
        ''' and 3 the parent gets 5, while if every lot has Nothing the parent gets Nothing rather
        ''' than 0.
        ''' </summary>
        Private Sub RecomputePicked()
            Dim QtyPicked As Decimal?
            Dim WeightPicked As Decimal?
            Dim LengthPicked As Decimal?
            For Each I In Me
                If I.QtyPicked.HasValue Then
                    QtyPicked = If(QtyPicked, 0D) + I.QtyPicked
                End If
                If I.WeightPicked.HasValue Then
                    WeightPicked = If(WeightPicked, 0D) + I.WeightPicked
                End If
                If I.LengthPicked.HasValue Then
                    LengthPicked = If(LengthPicked, 0D) + I.LengthPicked
                End If
            Next
            m_Parent.SetQtyPicked(QtyPicked)
            m_Parent.SetWeightPicked(WeightPicked)
            m_Parent.SetLengthPicked(LengthPicked)
        End Sub

        Protected Overrides Sub OnCollectionItemDelete(Item As PicklistDetailLot)
            MyBase.OnCollectionItemDelete(Item)
            ' A lot already marked as deleted can no longer read its GUID, so its index entry is
            ' found by the lot itself, and its row is not marked again. Only lots flagged
            ' InDatabase are queued; the others are just dropped.
            If Not Item.MarkedAsDeleted Then
                m_LotsByGUIDPicklistDetailLot.Remove(ToGuid(Item.GUIDPicklistDetailLot))
            Else
                m_LotsByGUIDPicklistDetailLot.Remove(m_LotsByGUIDPicklistDetailLot.FirstOrDefault(Function(P) P.Value Is Item).Key)
            End If
            ' Lots not flagged InDatabase are simply dropped, with no deletion statement later.
            If Item.InDatabase Then
                m_MarkedForDeletion.Add(Item)
            End If
            If Not Item.MarkedAsDeleted Then
                Item.m_DataRow.MarkAsDeleted()
            End If
        End Sub
        ''' <summary>
        ''' New rows from binding are created by the parent detail line instead of constructed here.
        ''' </summary>
        Public Overrides Function AddNew() As Object
            Return m_Parent.CreateLot()
        End Function

        Private ReadOnly Property IPicklistDetailLots_Item(Index As Integer) As IPicklistDetailLot Implements IPicklistDetailLots.Item
            Get
                Return MyBase.Item(Index)
            End Get
        End Property

        Private ReadOnly Property IPicklistDetailLots_Count As Integer Implements IPicklistDetailLots.Count
            Get
                Return Me.Count
            End Get
        End Property

        Public Function GetByGUIDPicklistDetailLot(GUIDPicklistDetailLot As String) As PicklistDetailLot
            ' An empty GUID or one not in the index gives Nothing instead of an error, and the
            ' empty check runs before ToGuid sees the string.
            If GUIDPicklistDetailLot = "" OrElse Not m_LotsByGUIDPicklistDetailLot.ContainsKey(ToGuid(GUIDPicklistDetailLot)) Then
                Return Nothing
            End If
            Return m_LotsByGUIDPicklistDetailLot.Item(ToGuid(GUIDPicklistDetailLot))
        End Function

        Private Function IPicklistDetailLots_GetByGUIDPicklistDetailLot(GUIDPicklistDetailLot As String) As IPicklistDetailLot Implements IPicklistDetailLots.GetByGUIDPicklistDetailLot
            Return GetByGUIDPicklistDetailLot(GUIDPicklistDetailLot)
        End Function
    End Class
End Namespace
