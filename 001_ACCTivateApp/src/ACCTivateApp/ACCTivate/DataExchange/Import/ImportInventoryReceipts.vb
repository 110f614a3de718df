Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
''' <summary>
''' Imports inventory receipts; each session holds receipt transactions. ComInterop.NewImportInventoryReceipts creates it.
''' </summary>
Public Class ImportInventoryReceipts : Inherits ImportInventory

  ''' <summary>
  ''' The interface argument must be an ImportDocument at runtime or the cast throws
  ''' InvalidCastException; WriteToDb and DefaultTransactionDate pass to the base unchanged.
  ''' </summary>
  Public Sub New(ByVal Import As ACCTivateAppInterfaces.IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As DateTime)
    MyBase.New(DirectCast(Import, ImportDocument), WriteToDb, DefaultTransactionDate)
  End Sub

  ''' <summary>
  ''' This ID and the session type are the only things that set this class apart from the other
  ''' inventory imports.
  ''' </summary>
  Public Overrides Function DocumentID() As String
    Return "receipt"
  End Function

  Protected Overrides Function CreateInventorySession(ByVal Session As Session) As InventorySession
    Return New InventoryReceiptSession(Session)
  End Function
End Class
End Namespace
