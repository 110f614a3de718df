Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
''' <summary>
''' Imports inventory balance adjustments; each session holds adjustment transactions. ComInterop.NewImportInventoryBalanceAdjustments creates it.
''' </summary>
Public Class ImportInventoryBalanceAdjustments : Inherits ImportInventory

  ''' <summary>
  ''' DirectCast accepts only an ImportDocument or a type derived from it, so any other
  ''' IImportDocument implementation throws InvalidCastException here rather than later.
  ''' </summary>
  Public Sub New(ByVal Import As ACCTivateAppInterfaces.IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As DateTime)
    MyBase.New(DirectCast(Import, ImportDocument), WriteToDb, DefaultTransactionDate)
  End Sub

  ''' <summary>
  ''' The fixed ID "balanceadj" names this document type and keeps it apart from "receipt" and
  ''' "transfer".
  ''' </summary>
  Public Overrides Function DocumentID() As String
    Return "balanceadj"
  End Function

  ''' <summary>
  ''' The new session wraps the Session passed in.
  ''' </summary>
  Protected Overrides Function CreateInventorySession(ByVal Session As Session) As InventorySession
    Return New InventoryBalanceAdjSession(Session)
  End Function
End Class
End Namespace
