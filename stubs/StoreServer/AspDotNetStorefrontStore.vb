' Store stand-in: the AspDotNetStorefront import web service (ASMX SOAP 1.1) as the
' AspDotNetStorefront connector calls it: DoItUsernamePwd (and DoIt, which ImportOrdersFromXML calls,
' the same way) with the account and an <AspDotNetStorefrontImport> request. Get Table="Orders"
' answers the <Order> XML files held in aspdotnetstorefront/Orders/ (Table="Customer" the <Customer>
' files in Customer/) that meet the DefaultWhereClause (comparisons "Field op value" joined by And)
' and the Criteria's attributes; a Query answers the catalogue (catalog.xml, in the FOR XML form the
' connector reads); Transactions (updates) are recorded and answered one by one. Another account
' gets an <Error>.
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Public Class AspDotNetStorefrontStore
    Inherits Store

    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Ns As XNamespace = "http://www.aspdotnetstorefront.com/"

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim Call_ As XElement = XDocument.Parse(Body).Root.Element(Soap + "Body").Elements().First(Function(E) E.Name = Ns + "DoItUsernamePwd" OrElse E.Name = Ns + "DoIt")
        Dim Result As XElement
        If CStr(Call_.Element(Ns + "AuthenticationEMail")) <> Username OrElse CStr(Call_.Element(Ns + "AuthenticationPassword")) <> Password Then
            Result = New XElement("Error", New XAttribute("Message", "Invalid username or password."))
        Else
            Dim Request As XElement = XElement.Parse(CStr(Call_.Element(Ns + "XmlInputRequestString")))
            Result = New XElement("AspDotNetStorefrontImportResult")
            For Each Part As XElement In Request.Elements()
                Select Case Part.Name.LocalName
                    Case "Get"
                        Dim Where As String = If(CStr(Part.Element("DefaultWhereClause")), "") & String.Concat(Part.Elements("Criteria").Attributes().Select(Function(A) " And " & A.Name.LocalName & " = '" & A.Value & "'"))
                        Result.Add(New XElement("Get", Part.Attribute("Name"), DataFiles(CStr(Part.Attribute("Table")), ".xml").Select(Function(F) XElement.Load(F)).Where(Function(X) Matches(X, Where))))
                    Case "Query"
                        Result.Add(New XElement("Query", Part.Attribute("Name"), New XElement("row", New XElement("result", IO.File.ReadAllText(IO.Path.Combine(Folder, "catalog.xml"))))))
                    Case "Transaction"
                        Record("aspdotnetstorefront", Context, Part.ToString())
                        Result.Add(New XElement("Transaction", Part.Attribute("Name")))
                End Select
            Next
        End If
        Reply(Context, 200, "text/xml; charset=utf-8", New XDocument(New XElement(Soap + "Envelope", New XElement(Soap + "Body",
            New XElement(Ns + (Call_.Name.LocalName & "Response"), New XElement(Ns + (Call_.Name.LocalName & "Result"), Result.ToString()))))).ToString())
    End Sub

    ''' <summary>True when the record meets every "Field op value" comparison of the clause.</summary>
    Private Shared Function Matches(Record As XElement, Where As String) As Boolean
        For Each Term As Match In Regex.Matches(Where, "(\w+) (=|<>|>=|<=|>|<) '?([^')]*)'?")
            Dim Left As Decimal, Right As Decimal
            Dim Value As String = CStr(Record.Element(Term.Groups(1).Value))
            Dim Order As Integer = If(Decimal.TryParse(Value, Left) AndAlso Decimal.TryParse(Term.Groups(3).Value, Right), Left.CompareTo(Right), String.Compare(Value, Term.Groups(3).Value, StringComparison.OrdinalIgnoreCase))
            Select Case Term.Groups(2).Value
                Case "=" : If Order <> 0 Then Return False
                Case "<>" : If Order = 0 Then Return False
                Case ">" : If Order <= 0 Then Return False
                Case "<" : If Order >= 0 Then Return False
                Case ">=" : If Order < 0 Then Return False
                Case "<=" : If Order > 0 Then Return False
            End Select
        Next
        Return True
    End Function
End Class
