Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
''' <summary>
''' Imports alternate product IDs into tbProductAlt by product and alternate ID. ComInterop.NewImportProductAlt creates it.
''' </summary>
Public Class ImportProductAlt : Inherits Import

  Public Sub New(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean)
    MyBase.New(DirectCast(Import, ImportDocument), WriteToDb, Date.Today)
  End Sub

  Public Overrides Function DocumentID() As String
    Return "productalt"
  End Function

  Public Overrides Sub ImportRow(ByRef Errors As ArrayList, ByVal OriginalRow As Hashtable, ByVal ConvertedRow As Hashtable, ByVal Row As Hashtable)
    ImportTableRow(Errors, Row, "tbProductAlt", "GUIDProduct", "AltProductID")
  End Sub
End Class
End Namespace
