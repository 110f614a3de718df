Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
''' <summary>
''' Imports product classes into tbProductClass by ProductClassID. ComInterop.NewImportProductClass creates it.
''' </summary>
Public Class ImportProductClass : Inherits Import

  Public Sub New(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean)
    MyBase.New(DirectCast(Import, ImportDocument), WriteToDb, Date.Today)
  End Sub

  Public Overrides Function DocumentID() As String
    Return "productclass"
  End Function

  Public Overrides Sub ImportRow(ByRef Errors As ArrayList, ByVal OriginalRow As Hashtable, ByVal ConvertedRow As Hashtable, ByVal Row As Hashtable)
    ImportTableRow(Errors, Row, "tbProductClass", "ProductClassID")
  End Sub

  ''' <summary>
  ''' Which of the class's link columns can be imported: an account column where the company's
  ''' tbProductClass has it, the sales class where class tracking is on.
  ''' </summary>
  Public Class Fields
    Public ImportSales As Boolean
    Public ImportReturns As Boolean
    Public ImportTradeDiscount As Boolean
    Public ImportCGS As Boolean
    Public ImportCGSAdj As Boolean
    Public ImportClass As Boolean

    Public Sub New(ByVal Session As Session)
      Dim Columns As DataColumnCollection = Session.Connections.ReturnDataTable("SELECT TOP 0 * FROM tbProductClass", "tbProductClass", False).Columns
      ImportSales = Columns.Contains("GUIDSalesAccount")
      ImportReturns = Columns.Contains("GUIDReturnsAccount")
      ImportTradeDiscount = Columns.Contains("GUIDTradeDiscountAccount")
      ImportCGS = Columns.Contains("GUIDCGSAccount")
      ImportCGSAdj = Columns.Contains("GUIDCGSAdjAccount")
      ImportClass = Columns.Contains("GUIDClass") AndAlso Session.Company.GetOptionBool("OrderProcessing", "UseClassTracking")
    End Sub
  End Class
End Class
End Namespace
