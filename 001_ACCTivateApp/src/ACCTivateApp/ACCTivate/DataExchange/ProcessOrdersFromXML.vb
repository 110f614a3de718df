Imports System.Xml.Serialization
Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.DataExchange

    ''' <summary>
    ''' Imports the orders of a converted download (orders-acctivate.xml) as sales orders of the
    ''' template. An order whose web order number the template already imported is skipped unless
    ''' Reimport is set; then its header is updated. An order that fails is logged and skipped, and
    ''' the rest go on. The template's last order number and timestamp follow the imported orders.
    ''' </summary>
    Public Class ProcessOrdersFromXML
        Inherits ProcessCustomersFromXML

        Public Sub New(ByVal Session As Session, ByVal Template As ShoppingCartTemplate, ByVal SyncState As SyncState, ByVal Log As Log, ByVal Converter As IConvert)
            MyBase.New(Session, Template, SyncState, Log, Converter)
        End Sub

        Public Overloads Shared Function LoadXMLFile(ByVal Filepath As String, ByVal Settings As Xml.XmlReaderSettings) As OrdersFromXML
            Using Reader As Xml.XmlReader = Xml.XmlReader.Create(Filepath, Settings)
                Return CType(New XmlSerializer(GetType(OrdersFromXML)).Deserialize(Reader), OrdersFromXML)
            End Using
        End Function

        ''' <summary>
        ''' Returns False when canceled. Without WriteToDb the orders are only validated. With
        ''' SkipOrdersWithWarnings an order that logs a warning is not saved; RollbackOnWarnings
        ''' does the same for the whole order.
        ''' </summary>
        Public Function ProcessXMLFile(ByVal Orders As OrdersFromXML, ByVal WriteToDb As Boolean, ByVal SkipOrdersWithWarnings As Boolean, ByVal RollbackOnWarnings As Boolean, ByVal Reimport As Boolean, ByVal DecryptCCNumbers As IDecryptCCNumbers) As Boolean
            If Orders.Orders Is Nothing Then Return True
            Dim State As New ImportState(m_Session, m_Log, m_Template, "order", m_Converter)
            For i As Integer = 0 To Orders.Orders.Count - 1
                If m_Cancel Then Return False
                Dim Source As XmlSchema.Order = Orders.Orders(i)
                m_ProgressTracker.SetProgress("Order " & Source.WebOrderNumber, i, Orders.Orders.Count)
                Using m_Log.Context.OpenIDSection(Source.WebOrderNumber)
                    Try
                        ImportOrder(State, Source, WriteToDb, SkipOrdersWithWarnings OrElse RollbackOnWarnings, Reimport, DecryptCCNumbers)
                    Catch Ex As Exception
                        m_Log.LogException(Ex)
                    End Try
                End Using
            Next
            Return True
        End Function

        Private Sub ImportOrder(ByVal State As ImportState, ByVal Source As XmlSchema.Order, ByVal WriteToDb As Boolean, ByVal SkipOnWarnings As Boolean, ByVal Reimport As Boolean, ByVal DecryptCCNumbers As IDecryptCCNumbers)
            If CBoolean(Source.Deleted, False, False) Then Return
            If Source.SkipMessage <> "" Then
                m_Log.LogNote("Order " & Source.WebOrderNumber & " skipped: " & Source.SkipMessage, Log.EntryType.InformationNote)
                Return
            End If
            Dim Existing As DataTable = Tables.tbOrdersDataRow.OpenDataTableByGUIDTemplateWebOrderNumber(m_Session.Connections, "GUIDOrder", m_Template.GUIDTemplate, Source.WebOrderNumber)
            If Existing.Rows.Count > 0 AndAlso Not Reimport Then Return
            Dim Warnings As Integer = m_Log.Warnings.Count
            If Source.WarningMessage <> "" Then m_Log.LogNote("Order " & Source.WebOrderNumber & ": " & Source.WarningMessage, Log.EntryType.WarningNote)

            Dim Order As SalesOrder = If(Existing.Rows.Count > 0, New SalesOrder(m_Session, CStr(DBGUIDToString(Existing.Rows(0)("GUIDOrder"))), True), New SalesOrder(m_Session))
            Order.GUIDTemplate = m_Template.GUIDTemplate
            Order.Log = m_Log
            If DecryptCCNumbers IsNot Nothing AndAlso Source.CheckOrCreditCardNumber <> "" Then Source.CheckOrCreditCardNumber = DecryptCCNumbers.DecryptCCNumber(m_Template.CCEncryptionKey, Source.CheckOrCreditCardNumber)
            SetFields(State, m_Converter, Order, "tbOrders", Source.ApplyConversions(State, Order.InDatabase), "Type", "OrderType", "TemplateID", "", "CheckOrCreditCardNumber", "CreditCardNumber")
            If Not Order.InDatabase AndAlso Source.OrderLines IsNot Nothing Then
                For Each Line As XmlSchema.Order.OrderLine In Source.OrderLines
                    SetFields(State, m_Converter, Order.CreateSalesOrderDetail(), "tbOrderDetail", Line.ApplyConversions(State, False), "VendorProductID", "ProductID", "Warehouse", "WarehouseID", "LineID", "WebOrderLineID")
                Next
            End If
            If SkipOnWarnings AndAlso m_Log.Warnings.Count > Warnings Then
                m_Log.LogNote("Order " & Source.WebOrderNumber & " skipped because of warnings.", Log.EntryType.WarningNote)
                Return
            End If
            If WriteToDb Then
                Order.Update()
                m_Template.DeleteImportSkipped(m_Session, Source.WebOrderNumber, Source.WebOrderID)
                ' The next download asks for orders after the highest number and date imported.
                Dim Number As Long, Last As Long
                If Long.TryParse(Source.WebOrderNumber, Number) AndAlso Not (Long.TryParse(m_Template.LastOrderNumber, Last) AndAlso Last >= Number) Then m_Template.LastOrderNumber = Source.WebOrderNumber
                Dim OrderDate As Date
                If m_Converter.TryParseDate(Source.OrderDate, OrderDate) AndAlso Not (m_Template.GetLastOrderTimestamp().HasValue AndAlso m_Template.GetLastOrderTimestamp().Value >= OrderDate) Then m_Template.LastOrderTimestamp = OrderDate.ToUniversalTime.ToString("u", Globalization.CultureInfo.InvariantCulture)
            End If
        End Sub

        ''' <summary>
        ''' Imports orders from a recordset whose fields carry the names of the XML schema's order
        ''' and line fields. Rows with the same WebOrderNumber make one order: the first row gives the
        ''' header, and every row with a VendorProductID adds a line.
        ''' </summary>
        <CLSCompliant(False)>
        Public Function ProcessOrdersFromRS(ByVal Sync As WebShoppingCartSync, ByVal Recordset As ADODB.Recordset, ByVal WriteToDb As Boolean, ByVal SkipOrdersWithWarnings As Boolean, ByVal RollbackOnWarnings As Boolean, ByVal Reimport As Boolean, ByVal RecordsetUtilities As ACCTivateAppInterfaces.IRecordsetUtilities) As Boolean
            Dim Orders As New OrdersFromXML With {.Orders = New List(Of XmlSchema.Order)}
            Dim ByNumber As New Dictionary(Of String, XmlSchema.Order)
            If Not (Recordset.BOF AndAlso Recordset.EOF) Then Recordset.MoveFirst()
            Do While Not Recordset.EOF
                Dim Number As String = CStr2(Recordset.Fields("WebOrderNumber").Value)
                If Not ByNumber.ContainsKey(Number) Then
                    ByNumber.Add(Number, CopyFields(Recordset, New XmlSchema.Order With {.OrderLines = New List(Of XmlSchema.Order.OrderLine)}))
                    Orders.Orders.Add(ByNumber(Number))
                End If
                Dim Line As XmlSchema.Order.OrderLine = CopyFields(Recordset, New XmlSchema.Order.OrderLine)
                If Line.VendorProductID <> "" Then ByNumber(Number).OrderLines.Add(Line)
                Recordset.MoveNext()
            Loop
            Return ProcessXMLFile(Orders, WriteToDb, SkipOrdersWithWarnings, RollbackOnWarnings, Reimport, Nothing)
        End Function

        Private Shared Function CopyFields(Of T)(ByVal Recordset As ADODB.Recordset, ByVal Target As T) As T
            For Each Field As ADODB.Field In Recordset.Fields
                Dim Member As Reflection.FieldInfo = GetType(T).GetField(Field.Name)
                If Member IsNot Nothing AndAlso Member.FieldType Is GetType(String) Then Member.SetValue(Target, CStr2(Field.Value))
            Next
            Return Target
        End Function
    End Class

End Namespace
