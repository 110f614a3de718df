' Holds one web order number and its status, both set by the constructor.
Namespace ACCTivateApp.ACCTivate.DataExchange
  Public Class MagentoOrderStatus
    Public WebOrderNumber As String ' The Increment_id.
    Public Status As String

    Public Sub New(ByVal WebOrderNumber As String, ByVal Status As String)
      Me.WebOrderNumber = WebOrderNumber
      Me.Status = Status
    End Sub
  End Class
End Namespace
