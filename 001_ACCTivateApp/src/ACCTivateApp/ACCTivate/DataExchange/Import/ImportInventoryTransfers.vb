Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
''' <summary>
''' Imports inventory transfers between warehouses. ComInterop.NewImportInventoryTransfers creates it.
''' </summary>
Public Class ImportInventoryTransfers : Inherits ImportInventory

  ''' <summary>
  ''' A non-ImportDocument argument throws InvalidCastException before the base constructor runs,
  ''' the same as in the other inventory imports.
  ''' </summary>
  Public Sub New(ByVal Import As ACCTivateAppInterfaces.IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As DateTime)
    MyBase.New(DirectCast(Import, ImportDocument), WriteToDb, DefaultTransactionDate)
  End Sub

  ''' <summary>
  ''' Each inventory import returns its own fixed ID, and "transfer" is the one this class reports.
  ''' </summary>
  Public Overrides Function DocumentID() As String
    Return "transfer"
  End Function

  ''' <summary>
  ''' The session is built on the Session argument.
  ''' </summary>
  Protected Overrides Function CreateInventorySession(ByVal Session As Session) As InventorySession
    Return New InventoryTransferSession(Session)
  End Function
End Class
End Namespace
