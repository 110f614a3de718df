' Intacct XML gateway stand-in: an HTTP listener on 127.0.0.1 that takes the gateway's request document
' (control, operation/authentication/login, content/function) and answers in the gateway's response form.
' It refuses a wrong sender ID or password, and a wrong login, with an errormessage; it keeps the objects
' that create_*/update_*/delete_* functions send (in memory) and answers get, get_list, get_companyprefs
' and get_closedbooksdate from them.
' Settings: the port is the first argument or INTACCT_PORT (default 14340); the data file (sender, company
' logins and their objects at start) is the second argument or company.xml beside the program.
Imports System.Net
Imports System.Xml.Linq

Module Program

    Private Sender As XElement
    Private Companies As New Dictionary(Of String, XElement)(StringComparer.OrdinalIgnoreCase)
    Private NextKey As Integer = 1000
    ' The element that names an object, where it is not key or recordno; a second object with the same one is refused.
    Private ReadOnly IdFields As New Dictionary(Of String, String) From {
        {"invoice", "invoiceno"}, {"bill", "billno"}, {"icitem", "itemid"}, {"customer", "customerid"},
        {"vendor", "vendorid"}, {"arterm", "name"}, {"apterm", "name"}, {"employee", "employeeid"}}

    Function Main(args As String()) As Integer
        Dim PortText As String = If(args.Length > 0, args(0), Environment.GetEnvironmentVariable("INTACCT_PORT"))
        Dim Port As Integer = If(String.IsNullOrEmpty(PortText), 14340, CInt(PortText))
        Dim Data = XDocument.Load(If(args.Length > 1, args(1), IO.Path.Combine(AppContext.BaseDirectory, "company.xml"))).Root
        Sender = Data.Element("sender")
        For Each c In Data.Elements("company")
            Companies(c.@companyid) = c
        Next
        Dim Listener As New HttpListener
        ' The listener takes plain HTTP on the loopback address and never looks at the request's
        ' path or method, whereas the Intacct gateway is reached over HTTPS at its own endpoint.
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        Console.WriteLine("Intacct gateway stand-in listening on 127.0.0.1:" & Port)
        Do
            Dim Context = Listener.GetContext()
            Dim Answer As XElement
            Try
                Using Reader As New IO.StreamReader(Context.Request.InputStream)
                    SyncLock Companies
                        Answer = Handle(StripNamespaces(XElement.Parse(Reader.ReadToEnd)))
                    End SyncLock
                End Using
            Catch ex As Exception
                Answer = New XElement("response", Control("failure", Nothing), ErrorMessage("XL03000009", "The request could not be read", ex.Message))
            End Try
            Dim Bytes = Text.Encoding.UTF8.GetBytes(New XDocument(Answer).ToString)
            Context.Response.ContentType = "text/xml"
            Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Context.Response.Close()
        Loop
    End Function

    Private Function StripNamespaces(e As XElement) As XElement
        Return New XElement(e.Name.LocalName, e.Attributes.Where(Function(a) Not a.IsNamespaceDeclaration).Select(Function(a) New XAttribute(a.Name.LocalName, a.Value)),
            e.Nodes.Select(Function(n) If(TypeOf n Is XElement, StripNamespaces(CType(n, XElement)), n)))
    End Function

    Private Function Control(Status As String, Request As XElement) As XElement
        Return New XElement("control", New XElement("status", Status),
            If(Request Is Nothing, Nothing, Request.Elements.Where(Function(x) x.Name <> "password")))
    End Function

    Private Function ErrorMessage(No As String, Description As String, Description2 As String) As XElement
        Return New XElement("errormessage", New XElement("error", New XElement("errorno", No),
            New XElement("description", Description), New XElement("description2", Description2), New XElement("correction")))
    End Function

    Private Function Handle(Request As XElement) As XElement
        Dim Ctl = Request.Element("control")
        If Ctl Is Nothing OrElse Ctl.Element("senderid")?.Value <> Sender.@senderid OrElse Ctl.Element("password")?.Value <> Sender.@password Then
            Return New XElement("response", Control("failure", Ctl), ErrorMessage("XL03000006", "Incorrect Intacct XML Partner ID or Partner Password.", ""))
        End If
        ' Only a login element can sign in here. The Intacct gateway also accepts a sessionid
        ' under authentication, but such a request gets the "Sign-in information is incorrect"
        ' answer from this code.
        Dim Login = Request.Element("operation")?.Element("authentication")?.Element("login")
        Dim Company As XElement = Nothing
        If Login IsNot Nothing Then Companies.TryGetValue(Login.Element("companyid")?.Value, Company)
        If Company Is Nothing OrElse Not Company.Elements("login").Any(Function(l) l.@userid = Login.Element("userid")?.Value AndAlso l.@password = Login.Element("password")?.Value) Then
            Return New XElement("response", Control("success", Ctl), New XElement("operation",
                New XElement("authentication", New XElement("status", "failure"), New XElement("userid", Login?.Element("userid")?.Value), New XElement("companyid", Login?.Element("companyid")?.Value)),
                ErrorMessage("XL03000006", "Sign-in information is incorrect", "")))
        End If
        ' Each function runs on its own and keeps its changes even when a later function in the
        ' same request fails. A transaction attribute on operation, which makes the Intacct
        ' gateway undo every function once one fails, is not read here.
        Dim Results = From f In Request.Element("operation").Element("content").Elements("function")
                      Select Run(Company, f.Elements.First, f.@controlid)
        Return New XElement("response", Control("success", Ctl), New XElement("operation",
            New XElement("authentication", New XElement("status", "success"), New XElement("userid", Login.Element("userid").Value),
                New XElement("companyid", Company.@companyid), New XElement("sessiontimestamp", Date.Now.ToString("s"))),
            Results.ToList))
    End Function

    Private Function StoreName(Name As String) As String
        Return If(Name = "item", "icitem", Name)
    End Function

    Private Function Find(Company As XElement, ObjectName As String, Key As String) As XElement
        Return Company.Elements(ObjectName).FirstOrDefault(Function(o) o.Element("key")?.Value = Key OrElse o.Element("recordno")?.Value = Key OrElse
            (IdFields.ContainsKey(ObjectName) AndAlso o.Element(IdFields(ObjectName))?.Value = Key))
    End Function

    Private Function Result(Fn As XElement, ControlID As String, ParamArray Content() As Object) As XElement
        Return New XElement("result", New XElement("status", "success"), New XElement("function", Fn.Name.LocalName), New XElement("controlid", ControlID), Content)
    End Function

    Private Function Failure(Fn As XElement, ControlID As String, No As String, Description As String) As XElement
        Return New XElement("result", New XElement("status", "failure"), New XElement("function", Fn.Name.LocalName), New XElement("controlid", ControlID), ErrorMessage(No, Description, ""))
    End Function

    ''' <summary>The data element of a read, left out when nothing is found (as the gateway does).</summary>
    Private Function Data(ObjectName As String, Found As IEnumerable(Of XElement)) As XElement
        If Not Found.Any Then Return Nothing
        Return New XElement("data", New XAttribute("listtype", ObjectName), New XAttribute("count", Found.Count), Found)
    End Function

    Private Function Run(Company As XElement, Fn As XElement, ControlID As String) As XElement
        Dim Name = Fn.Name.LocalName
        Dim Verb = Name.Split("_"c)(0)
        Dim ObjectName = StoreName(If(Fn.@object, Name.Substring(Name.IndexOf("_"c) + 1)))
        Select Case Verb
            Case "create"
                Dim Obj As New XElement(ObjectName, Fn.Elements)
                NextKey += 1
                ' An object sent without its ID (the company numbers them, as customers with a document sequence) takes the next key.
                If IdFields.ContainsKey(ObjectName) AndAlso String.IsNullOrEmpty(Obj.Element(IdFields(ObjectName))?.Value) Then Obj.SetElementValue(IdFields(ObjectName), NextKey)
                If IdFields.ContainsKey(ObjectName) AndAlso Find(Company, ObjectName, Obj.Element(IdFields(ObjectName))?.Value) IsNot Nothing Then
                    Return Failure(Fn, ControlID, "PL01000127", String.Format("A {0} with {1} {2} already exists", ObjectName, IdFields(ObjectName), Obj.Element(IdFields(ObjectName)).Value))
                End If
                ' Transactions are keyed by record number, the other objects by their ID.
                If Obj.Element("key") Is Nothing Then Obj.AddFirst(New XElement("key", If(IdFields.ContainsKey(ObjectName) AndAlso ObjectName <> "invoice" AndAlso ObjectName <> "bill", Obj.Element(IdFields(ObjectName))?.Value, CStr(NextKey))))
                If Obj.Element("recordno") Is Nothing Then Obj.Add(New XElement("recordno", NextKey))
                Obj.Add(New XElement("whencreated", Date.Now.ToString("MM/dd/yyyy HH:mm:ss")), New XElement("whenmodified", Date.Now.ToString("MM/dd/yyyy HH:mm:ss")))
                Company.Add(Obj)
                Return Result(Fn, ControlID, New XElement("key", Obj.Element("key").Value))
            Case "update", "delete"
                Dim Key = If(Fn.@key, If(Fn.Attributes.FirstOrDefault?.Value, ""))
                Dim Obj = Find(Company, ObjectName, Key)
                If Obj Is Nothing Then Return Failure(Fn, ControlID, "DL03000005", String.Format("No {0} with key {1}", ObjectName, Key))
                If Verb = "delete" Then
                    Obj.Remove()
                Else
                    For Each Field In Fn.Elements
                        Obj.SetElementValue(Field.Name, Nothing)
                        Obj.Add(Field)
                    Next
                    Obj.SetElementValue("whenmodified", Date.Now.ToString("MM/dd/yyyy HH:mm:ss"))
                End If
                Return Result(Fn, ControlID, New XElement("key", Obj.Element("key").Value))
            Case "get"
                If Name = "get_companyprefs" Then Return Result(Fn, ControlID, Data("companypref", Company.Elements("companypref").Where(Function(p) p.Element("application")?.Value = Fn.@application)))
                If Name = "get_closedbooksdate" Then Return Result(Fn, ControlID, Data("closedbooksdate", Company.Elements("closedbooksdate")))
                ' Every matching object comes back in one answer. The get_list attributes that
                ' page the gateway's results (maxitems and start) are not read here, so paging
                ' never happens.
                If Name = "get_list" Then Return Result(Fn, ControlID, Data(ObjectName, Company.Elements(ObjectName).Where(Function(o) Matches(o, Fn.Element("filter")))))
                Dim Obj = If(Fn.@key Is Nothing, Company.Element(ObjectName), Find(Company, ObjectName, Fn.@key))
                Return Result(Fn, ControlID, Data(ObjectName, If(Obj Is Nothing, {}, {Obj})))
        End Select
        Return Failure(Fn, ControlID, "XL03000003", "Unknown function " & Name)
    End Function

    ''' <summary>A get_list filter of expressions (field, operator, value), all of which must hold; dates compare as dates.</summary>
    Private Function Matches(Obj As XElement, Filter As XElement) As Boolean
        If Filter Is Nothing Then Return True
        For Each e In Filter.Descendants("expression")
            Dim Have = Obj.Element(e.Element("field").Value)?.Value
            Dim Want = e.Element("value").Value
            Dim d1, d2 As Date
            Dim Cmp = If(Date.TryParse(Have, Globalization.CultureInfo.InvariantCulture, Nothing, d1) AndAlso Date.TryParse(Want, Globalization.CultureInfo.InvariantCulture, Nothing, d2), d1.CompareTo(d2), String.Compare(Have, Want))
            ' Here an operator outside this list, such as like or !=, excludes nothing, whereas
            ' the Intacct gateway applies it. Because Descendants collects expressions nested in
            ' any logical clause, they are all treated as joined by "and", even inside an "or"
            ' clause that the gateway would honour.
            Select Case e.Element("operator").Value
                Case "=" : If Cmp <> 0 Then Return False
                Case ">=" : If Cmp < 0 Then Return False
                Case "<=" : If Cmp > 0 Then Return False
                Case ">" : If Cmp <= 0 Then Return False
                Case "<" : If Cmp >= 0 Then Return False
            End Select
        Next
        Return True
    End Function

End Module
