' Store stand-in: the CoreCommerce XML API as the CoreCommerce connector calls it: one POST of a
' <Request> with Authentication and Action. Searches (SearchCriteria by Ids, OrderNumbers, Skus or
' DateRanges) answer from the orders, customers and products held as XML files in corecommerce/
' Order/, Customer/ and Product/; a request with a <List> is an update, recorded and confirmed.
' Another account gets CoreCommerce's error response.
Imports System.Net
Imports System.Xml.Linq

Public Class CoreCommerceStore
    Inherits Store

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim Request As XElement = XElement.Parse(Body)
        Dim Login As XElement = Request.Element("Authentication")
        If CStr(Login?.Element("Username")) <> Username OrElse CStr(Login?.Element("Password")) <> Password Then
            Answer(Context, New XElement("Response", New XElement("Status", "ERROR_CODE"), New XElement("Code", "401"), New XElement("Message", "Authentication failed.")))
            Return
        End If
        Dim Kind As String = System.Text.RegularExpressions.Regex.Match(CStr(Request.Element("Action")), "^ACTION_TYPE_(\w+?)_(LIST|EDIT)$").Groups(1).Value
        Dim Table As String = Kind.Substring(0, 1) & Kind.Substring(1).ToLowerInvariant()
        If Request.Element("List") IsNot Nothing Then
            Record("corecommerce", Context, Body)
            Answer(Context, New XElement("Response", New XElement("Status", "SUCCESS_CODE"), New XElement("Message", Request.Element("List").Elements().Count() & " updated.")))
            Return
        End If
        Dim Criteria As XElement = Request.Element("SearchCriteria")
        Dim Found = DataFiles(Table, ".xml").Select(Function(F) XElement.Load(F)).Where(Function(X) Matches(X, Criteria)).ToList()
        Answer(Context, New XElement("Response", New XElement("Status", "SUCCESS_CODE"), New XElement("List", New XAttribute("length", Found.Count), Found)))
    End Sub

    ''' <summary>Each criterion given narrows the search: Ids (the id attribute), OrderNumbers, Skus,
    ''' and DateRanges (From / To against DateCreated, either end open when empty).</summary>
    Private Shared Function Matches(Record As XElement, Criteria As XElement) As Boolean
        If Criteria Is Nothing Then Return True
        For Each Criterion As XElement In Criteria.Elements()
            Dim Values As List(Of String) = Criterion.Elements().Select(Function(X) X.Value).ToList()
            Select Case Criterion.Name.LocalName
                Case "Ids" : If Not Values.Contains(CStr(Record.Attribute("id"))) Then Return False
                Case "OrderNumbers" : If Not Values.Contains(CStr(Record.Element("OrderNumber"))) Then Return False
                Case "Skus" : If Not Values.Contains(CStr(Record.Element("Sku"))) Then Return False
                Case "DateRanges"
                    Dim Range As XElement = Criterion.Element("DateRange")
                    If Not InRange(ReadDate(CStr(Record.Element("DateCreated"))), ReadDate(CStr(Range.Element("From"))), ReadDate(CStr(Range.Element("To")))) Then Return False
            End Select
        Next
        Return True
    End Function

    Private Shared Sub Answer(Context As HttpListenerContext, Element As XElement)
        Reply(Context, 200, "text/xml", "<?xml version=""1.0"" encoding=""utf-8""?>" & Element.ToString())
    End Sub
End Class
