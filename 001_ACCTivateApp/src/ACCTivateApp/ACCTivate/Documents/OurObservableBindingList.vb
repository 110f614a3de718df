' Turns collection-change notifications into per-item hooks that derived lists can override. After
' the base handling runs, each added item goes to OnCollectionItemAdd and each removed item goes
' to OnCollectionItemDelete. Moves and replacements call neither hook.
Namespace ACCTivateApp.ACCTivate.Documents

	Public Class OurObservableBindingList(Of T)
		Inherits ObservableBindingList(Of T)

		''' <summary>
		''' Exposed through MarkedForDeletion. Nothing in this class adds items to it.
		''' </summary>
		Protected m_MarkedForDeletion As New List(Of T)

		Protected Overrides Sub OnCollectionChanged(e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
			' The base handler runs first, so its listeners are notified before the per-item hooks
			' fire.
			MyBase.OnCollectionChanged(e)

			Select Case e.Action
				Case Specialized.NotifyCollectionChangedAction.Add
					If e.NewItems IsNot Nothing Then
						For Each lNewItem As T In e.NewItems
							OnCollectionItemAdd(lNewItem)
						Next
					End If
				Case Specialized.NotifyCollectionChangedAction.Move
				Case Specialized.NotifyCollectionChangedAction.Remove, Specialized.NotifyCollectionChangedAction.Reset
					' When an event, such as a Reset, carries no old-item list, no delete hook
					' runs.
					If e.OldItems IsNot Nothing Then
						For Each lOldItem As T In e.OldItems
							OnCollectionItemDelete(lOldItem)
						Next
					End If
				Case Specialized.NotifyCollectionChangedAction.Replace
			End Select
		End Sub

		Public ReadOnly Property MarkedForDeletion() As List(Of T)
			Get
				Return m_MarkedForDeletion
			End Get
		End Property

		''' <summary>
		''' Empty by default. It is called once for each added item.
		''' </summary>
		Protected Overridable Sub OnCollectionItemAdd(ByVal Item As T)
		End Sub

		Protected Overridable Sub OnCollectionItemDelete(ByVal Item As T)
		End Sub

	End Class

End Namespace
