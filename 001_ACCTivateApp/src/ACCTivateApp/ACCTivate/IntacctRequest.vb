Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports ACCTivateApp.ACCTivate.IntacctXML

Namespace ACCTivateApp.ACCTivate

''' <summary>
''' One request to the Intacct XML gateway: the control and login blocks, the functions appended to it, and
''' the response parsed into the Response classes. The gateway's address, sender ID and sender password
''' are the program's settings (My.MySettings).
''' </summary>
Public Class IntacctRequest
    ''' <summary>
    ''' Credentials and options kept until Submit builds the request. A non-empty m_EntityID adds a
    ''' locationid to the login block, m_Unique is sent as uniqueid "true" or "false", and an empty
    ''' m_LogPath turns off logging.
    ''' </summary>
    Private m_UserID, m_Password, m_CompanyID, m_EntityID, m_APIVersion, m_LogPath As String
    Private m_Unique As Boolean
    ''' <summary>
    ''' The wrapped function elements, in append order. Submit places them all in one content block,
    ''' so every Append call before Submit goes out in a single request.
    ''' </summary>
    Private m_Functions As New List(Of XElement)
    ''' <summary>What each appended function names (its key or object), in order; used in messages.</summary>
    Public ReadOnly RequestTag As New List(Of String)
    ''' <summary>
    ''' Shared by all instances and read or written only inside the SyncLock in GetSerializer, so
    ''' each root type's serializer is built once per process.
    ''' </summary>
    Private Shared s_Serializers As New Dictionary(Of Type, XmlSerializer)

    Public Sub New(UserID As String, Password As String, CompanyID As String, EntityID As String, APIVersion As String, Unique As Boolean, LogPath As String, LogHeader As ILogHeader)
        m_UserID = UserID
        m_Password = Password
        m_CompanyID = CompanyID
        m_EntityID = EntityID
        m_APIVersion = APIVersion
        m_Unique = Unique
        m_LogPath = LogPath
    End Sub

#Region "Functions"
    ''' <summary>
    ''' The controlid is "f" plus the count before the add, so the first function is f0 and the
    ''' second f1. RequestTag grows in step, so RequestTag(0) names the function whose result Submit
    ''' returns.
    ''' </summary>
    Private Sub Append(Tag As String, Content As XElement)
        RequestTag.Add(Tag)
        m_Functions.Add(New XElement("function", New XAttribute("controlid", "f" & m_Functions.Count), Content))
    End Sub

    ''' <summary>
    ''' The writer must be disposed before Doc.Root is read, because closing it flushes the
    ''' serialized element into the document. The single empty namespace entry keeps the xsi and xsd
    ''' declarations off the root.
    ''' </summary>
    Private Sub AppendObject(Tag As String, Obj As Object)
        Dim Doc As New XDocument
        Using w = Doc.CreateWriter
            GetSerializer(Obj.GetType).Serialize(w, Obj, New XmlSerializerNamespaces({XmlQualifiedName.Empty}))
        End Using
        Append(Tag, Doc.Root)
    End Sub

    Private Sub AppendGet(ObjectName As String, Key As String)
        ' A Nothing key becomes an empty attribute, since XAttribute rejects a Nothing value.
        Append(Key, New XElement("get", New XAttribute("object", ObjectName), New XAttribute("key", If(Key, ""))))
    End Sub

    ''' <summary>A get_list of one object type, filtered to the records modified on or after StartDate when it is given.</summary>
    Private Sub AppendList(ObjectName As String, Optional StartDate As Date? = Nothing)
        Dim List As New XElement("get_list", New XAttribute("object", ObjectName))
        ' A date at or below SqlDateTime.MinValue sends no filter, so the full list is returned.
        ' GetSyncTime returns that value when no row exists or FullSync is set. Any later date
        ' keeps records whose whenmodified is on or after it, to the second.
        If StartDate.HasValue AndAlso StartDate.Value > SqlTypes.SqlDateTime.MinValue.Value Then
            List.Add(New XElement("filter", New XElement("expression", New XElement("field", "whenmodified"), New XElement("operator", ">="), New XElement("value", StartDate.Value.ToString("MM/dd/yyyy HH:mm:ss")))))
        End If
        Append(ObjectName, List)
    End Sub

    Public Sub AppendInvoiceAddQuery(Invoice As Request.create_invoice)
        AppendObject(Invoice.invoiceno, Invoice)
    End Sub
    Public Sub AppendBillAddQuery(Bill As Request.create_bill)
        AppendObject(Bill.billno, Bill)
    End Sub
    Public Sub AppendJournalAddQuery(Journal As Request.create_gltransaction)
        AppendObject(Journal.referenceno, Journal)
    End Sub
    Public Sub AppendCreateItemQuery(Item As Request.create_item)
        AppendObject(Item.itemid, Item)
    End Sub
    Public Sub AppendInvoiceDeleteQuery(Key As String, ExternalKey As String)
        Append(Key, New XElement("delete_invoice", New XAttribute("key", Key)))
    End Sub
    Public Sub AppendJournalDeleteQuery(Key As String)
        Append(Key, New XElement("delete_gltransaction", New XAttribute("key", Key)))
    End Sub
    Public Sub AppendInvoiceQuery(Key As String, ExternalKey As String)
        AppendGet("invoice", Key)
    End Sub
    Public Sub AppendItemQuery(ItemID As String)
        AppendGet("item", ItemID)
    End Sub
    Public Sub AppendARTermQuery(Key As String)
        AppendGet("arterm", Key)
    End Sub
    Public Sub AppendCompanyPrefsQuery(Application As String)
        Append(Application, New XElement("get_companyprefs", New XAttribute("application", Application)))
    End Sub
    Public Sub AppendCompanyInfoQuery()
        Append("company_info", New XElement("get", New XAttribute("object", "company_info")))
    End Sub
    Public Sub AppendClosedBooksDateQuery()
        Append("closedbooksdate", New XElement("get_closedbooksdate"))
    End Sub
    Public Sub AppendInvoiceListQuery(StartDate As Date?)
        AppendList("invoice", StartDate)
    End Sub
    Public Sub AppendItemListQuery()
        AppendList("item")
    End Sub
    Public Sub AppendClassListQuery(StartDate As Date?)
        AppendList("class", StartDate)
    End Sub
    Public Sub AppendLocationListQuery(StartDate As Date?)
        AppendList("location", StartDate)
    End Sub
    Public Sub AppendDepartmentListQuery(StartDate As Date?)
        AppendList("department", StartDate)
    End Sub
    Public Sub AppendProjectListQuery(StartDate As Date?)
        AppendList("project", StartDate)
    End Sub
    ''' <summary>
    ''' These overloads take a plain Date, which widens to Date? when passed on. A MinValue date
    ''' still means no filter.
    ''' </summary>
    Public Sub AppendARTermListQuery(StartDate As Date)
        AppendList("arterm", StartDate)
    End Sub
    Public Sub AppendAPTermListQuery(StartDate As Date)
        AppendList("apterm", StartDate)
    End Sub
    Public Sub AppendPaymentListQuery(StartDate As Date)
        AppendList("arpayment", StartDate)
    End Sub
    ''' <summary>
    ''' For update_customer the customer ID goes out as an attribute, and for any other function
    ''' name it goes out as a child element. The unused branch yields Nothing, which XElement
    ''' ignores as content.
    ''' </summary>
    Public Sub AppendCustomerQuery(FunctionName As String, CustomerID As String, Name As String, Status As String)
        Append(CustomerID, New XElement(FunctionName, If(FunctionName = "update_customer", New XAttribute("customerid", CustomerID), Nothing),
            If(FunctionName = "update_customer", Nothing, New XElement("customerid", CustomerID)), New XElement("name", Name), New XElement("status", Status)))
    End Sub
    Public Sub AppendListQuery(ObjectName As String, StartDate As Date)
        AppendList(ObjectName, StartDate)
    End Sub
#End Region

    ''' <summary>
    ''' Sends the request and returns the first function's result. A refused sender or login always throws an
    ''' IntacctException; a failed function throws only when ThrowOnError is set, else its result comes back
    ''' with its status and error message.
    ''' </summary>
    Public Function Submit(ThrowOnError As Boolean) As Response.result
        ' Each call builds the request again with a new GUID controlid. Sender credentials come
        ' from settings and login credentials from this instance, and locationid is left out when
        ' m_EntityID is empty.
        Dim Req As New XElement("request",
            New XElement("control",
                New XElement("senderid", My.MySettings.Default.IntacctSenderID),
                New XElement("password", My.MySettings.Default.IntacctSenderPassword),
                New XElement("controlid", Guid.NewGuid.ToString),
                New XElement("uniqueid", If(m_Unique, "true", "false")),
                New XElement("dtdversion", m_APIVersion)),
            New XElement("operation",
                New XElement("authentication",
                    New XElement("login",
                        New XElement("userid", m_UserID),
                        New XElement("companyid", m_CompanyID),
                        New XElement("password", m_Password),
                        If(m_EntityID <> "", New XElement("locationid", m_EntityID), Nothing))),
                New XElement("content", m_Functions)))
        Dim Text As String
        Using Client As New Net.WebClient
            Client.Headers(Net.HttpRequestHeader.ContentType) = "x-intacct-xml-request"
            ' The body goes to the gateway as one HTTP POST. A transport or HTTP failure surfaces
            ' as the WebClient's exception, before any logging or parsing.
            Text = Client.UploadString(My.MySettings.Default.IntacctGatewayURL, New XDocument(Req).ToString)
        End Using
        ' The request and the raw response are appended as a pair, so the log shows exactly what
        ' was sent and what came back.
        If m_LogPath <> "" Then IO.File.AppendAllText(IO.Path.Combine(m_LogPath, "IntacctXML.log"), Req.ToString & vbCrLf & Text & vbCrLf)

        Dim Resp As Response.response
        Using Reader As New IO.StringReader(Text)
            ' The response is read with the same namespace-free mapping used for requests, so the
            ' gateway's unqualified elements bind to the generated classes.
            Resp = CType(GetSerializer(GetType(Response.response)).Deserialize(Reader), Response.response)
        End Using
        Dim Operation As Response.operation = Nothing
        ' An errormessage at the top level means the control block, or sender, was refused, and it
        ' is thrown before the operation is looked at. If(..., {}) treats a missing Items array as
        ' empty.
        For Each Entry In If(Resp.Items, {})
            If TypeOf Entry Is Response.errormessage Then Throw New IntacctException("The Intacct gateway refused the request:", CType(Entry, Response.errormessage))
            If TypeOf Entry Is Response.operation Then Operation = CType(Entry, Response.operation)
        Next
        Dim Result As Response.result = Nothing
        ' Within the operation, an errormessage means the login failed. Only the first result is
        ' kept, which matches the f0 function, and results after it are ignored.
        For Each Entry In If(Operation.Items, {})
            If TypeOf Entry Is Response.errormessage Then Throw New IntacctException("Intacct login failed:", CType(Entry, Response.errormessage))
            If Result Is Nothing AndAlso TypeOf Entry Is Response.result Then Result = CType(Entry, Response.result)
        Next
        ' Any status other than "success" counts as failure. The message uses the result's
        ' function name, the first RequestTag entry and the first error entry.
        If ThrowOnError AndAlso Result.status <> "success" Then
            Throw New IntacctException(String.Format("Intacct {0} {1} failed:", Result.function, RequestTag(0)), Result.errormessage(0))
        End If
        Return Result
    End Function

    ''' <summary>
    ''' The gateway's XML carries no namespace, while the generated classes name several; each type reached
    ''' from T is mapped without one. Serializers are kept, as each made with overrides builds new code.
    ''' </summary>
    Private Shared Function GetSerializer(T As Type) As XmlSerializer
        ' The whole lookup and build runs under the lock, so two threads asking for the same type
        ' cannot build it twice or change the dictionary at the same time.
        SyncLock s_Serializers
            If Not s_Serializers.ContainsKey(T) Then
                Dim Map As New XmlAttributeOverrides
                Dim Seen As New HashSet(Of Type)
                ' The walk starts from T and visits every type reachable through properties, so
                ' nested classes also lose their namespaces.
                Dim Pending As New Stack(Of Type)({T})
                While Pending.Count > 0
                    Dim Current = Pending.Pop
                    ' Array properties are followed to their element type, since the mapping
                    ' belongs to the item class.
                    If Current.IsArray Then Current = Current.GetElementType
                    ' Only types in the IntacctXML namespaces are mapped, so String, Date and
                    ' framework types are skipped. Seen.Add fails on a repeat, which also stops
                    ' cycles between classes.
                    If Current.Namespace Is Nothing OrElse Not Current.Namespace.StartsWith("ACCTivateApp.ACCTivate.IntacctXML") OrElse Not Seen.Add(Current) Then Continue While
                    ' XmlAttributes built from the type copies its existing attributes, so root
                    ' and type names stay the same and only the namespace is cleared.
                    Dim Attrs As New XmlAttributes(Current)
                    If Attrs.XmlType IsNot Nothing Then Attrs.XmlType.Namespace = Nothing
                    If Attrs.XmlRoot IsNot Nothing Then Attrs.XmlRoot.Namespace = Nothing
                    Map.Add(Current, Attrs)
                    For Each P In Current.GetProperties
                        Pending.Push(P.PropertyType)
                        ' Types named on XmlElement attributes are pushed as well. This reaches
                        ' classes such as sotransitem, which sit behind Object-typed choice arrays
                        ' and are not visible from the property type.
                        For Each E As XmlElementAttribute In P.GetCustomAttributes(GetType(XmlElementAttribute), False)
                            If E.Type IsNot Nothing Then Pending.Push(E.Type)
                        Next
                    Next
                End While
                ' Building a serializer with overrides is costly and produces new code each time,
                ' so it is made once per root type and reused.
                s_Serializers(T) = New XmlSerializer(T, Map)
            End If
            Return s_Serializers(T)
        End SyncLock
    End Function
End Class

End Namespace
