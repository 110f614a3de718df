Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
''' <summary>
''' Imports product types into tbProductType by ProductType. ComInterop.NewImportProductType creates it.
''' </summary>
Public Class ImportProductType : Inherits Import

  Public Sub New(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean)
    ' The import date is fixed to today at construction, and DirectCast throws when the passed
    ' document is not an ImportDocument.
    MyBase.New(DirectCast(Import, ImportDocument), WriteToDb, Date.Today)
  End Sub

  Public Overrides Function DocumentID() As String
    Return "producttype"
  End Function

  Public Overrides Sub ImportRow(ByRef Errors As ArrayList, ByVal OriginalRow As Hashtable, ByVal ConvertedRow As Hashtable, ByVal Row As Hashtable)
    ' Rows are keyed on the single ProductType column, unlike product alternates, which key on a
    ' product and alternate ID pair.
    ImportTableRow(Errors, Row, "tbProductType", "ProductType")
  End Sub
End Class
End Namespace
