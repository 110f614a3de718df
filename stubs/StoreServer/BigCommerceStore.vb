' Store stand-in: the BigCommerce v2 API as the BigCommerce connector calls it (filled in below).
Imports System.Net

Public Class BigCommerceStore
    Inherits Store

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Reply(Context, 404, "application/xml", "<errors/>")
    End Sub
End Class
