' Store stand-in: the Volusion API as the Volusion connector calls it: GET with API_Name
' Generic\Orders or Generic\Customers and WHERE_Column / WHERE_Value answers the records held as
' XML files in volusion/Orders/ and Customers/; POST with Import=Insert records the xmldata sent
' and answers a result per record. Every request carries Login and EncryptedPassword; others get
' Volusion's ReturnResult failure.
Imports System.Net
Imports System.Xml.Linq

Public Class VolusionStore
    Inherits Store

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim Query = Context.Request.QueryString
        If Query("Login") <> Username OrElse Query("EncryptedPassword") <> Password Then
            Answer(Context, New XElement("ReturnResult", New XElement("Success", "False"), New XElement("Message", "Invalid login or password.")))
        ElseIf Context.Request.HttpMethod = "POST" AndAlso Query("Import") = "Insert" Then
            Record("volusion", Context, Body)
            Answer(Context, New XElement("Volusion_API", XElement.Parse(Body).Elements().Select(Function(X) New XElement(X.Name, New XElement("Success", "True")))))
        ElseIf Context.Request.HttpMethod = "GET" AndAlso If(Query("API_Name"), "").StartsWith("Generic\") Then
            Dim Table As String = Query("API_Name").Substring("Generic\".Length)
            Dim Column As String = If(Query("WHERE_Column"), "")
            Column = Column.Substring(Column.IndexOf("."c) + 1)
            Answer(Context, New XElement("xmldata", DataFiles(Table, ".xml").Select(Function(F) XElement.Load(F)).
                Where(Function(X) Column = "" OrElse CStr(X.Element(Column)) = Query("WHERE_Value"))))
        Else
            Answer(Context, New XElement("ReturnResult", New XElement("Success", "False"), New XElement("Message", "Unknown API request.")))
        End If
    End Sub

    Private Shared Sub Answer(Context As HttpListenerContext, Element As XElement)
        Reply(Context, 200, "text/xml", "<?xml version=""1.0"" encoding=""utf-8""?>" & Element.ToString())
    End Sub
End Class
