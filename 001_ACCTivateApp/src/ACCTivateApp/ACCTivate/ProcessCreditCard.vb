' Reads single values from XML via XPath with fixed fallbacks, and loads an invoice or an order
' from SQL Server into a DataSet. Both loaders alias their columns to the same names (DocNumber,
' CustomerID, BillTo…, ShipTo…, ShippingCharge, Taxable), so callers can read a Header table and
' an optional Detail table the same way whichever document they started from. Each loader fills
' the header first and the detail rows second, into one DataSet, through
' Session.Connections.FillDataSet.
Imports ADODB
Imports ACCTivateApp.ACCTivate.PaymentProcessing

Namespace ACCTivateApp.ACCTivate
Public Class ProcessCreditCard
    Friend Shared Function GetElementValue(ByVal Navigator As System.Xml.XPath.XPathNavigator, _
		ByVal ElementName As String, _
		Optional ByVal NSManager As System.Xml.XmlNamespaceManager = Nothing) As String
        ' The XPath is evaluated relative to the navigator's current node. A path that uses a
        ' namespace prefix needs NSManager to resolve that prefix.
        Dim Node As System.Xml.XPath.XPathNavigator = Navigator.SelectSingleNode(ElementName, NSManager)
        ' A missing node returns an empty string rather than Nothing, so callers cannot tell an
        ' absent element from an empty one.
        Return If(Node Is Nothing, "", Node.Value)
    End Function

    Friend Shared Function GetElementValueDate(ByVal Navigator As System.Xml.XPath.XPathNavigator, _
		ByVal ElementName As String) As Date
        ' Takes no namespace manager, so only unprefixed paths can be used here.
        Dim Node As System.Xml.XPath.XPathNavigator = Navigator.SelectSingleNode(ElementName)
        ' A missing node returns Date.MinValue. A node whose text is not a valid XML date-time
        ' makes ValueAsDateTime throw instead of falling back.
        Return If(Node Is Nothing, Date.MinValue, Node.ValueAsDateTime)
    End Function

    Friend Shared Function GetElementValueInt(ByVal Navigator As System.Xml.XPath.XPathNavigator, _
		ByVal ElementName As String) As Integer
        Dim Node As System.Xml.XPath.XPathNavigator = Navigator.SelectSingleNode(ElementName)
        ' A missing node returns 0, which is indistinguishable from a literal 0. Non-integer text
        ' makes ValueAsInt throw.
        Return If(Node Is Nothing, 0, Node.ValueAsInt)
    End Function

    '	----------------------------------------------------------------------------
    '	Function:	GetInvoiceDetailsForCC
    '	Purpose:	Returns a dataset with the invoice header and the first
    '				shipped detail rows.
    '---------------------------------------------------------------------------
    Friend Shared Function GetInvoiceDetailsForCC(ByVal Session As Session, _
      ByVal GUIDInvoice As System.Guid, _
      ByVal MaxDetailRows As Integer) As DataSet

        ' The LEFT JOINs keep the invoice row even when it has no linked order or tax code; the
        ' order columns then come back as DBNull. COALESCE plus the cast makes Taxable a bit that
        ' is false rather than DBNull. InvoiceNumber is aliased to DocNumber to match the order
        ' query, and this header additionally carries the linked order's OrderNumber.
        Dim DataSet As New DataSet()

        'Get the header info SqlCommand    
        Using Command As New SqlClient.SqlCommand( _
            "SELECT " & _
            "t.InvoiceNumber AS DocNumber,t.CustomerID,t.BillToName," & _
            "t.BillToCity,t.BillToState,t.BillToZip,t.BillToCountry," & _
            "t.ShipToAddress1,t.ShipToAddress2,t.ShipToCity,t.ShipToState," & _
            "t.ShipToZip,t.ShipToCountry,o.WebOrderNumber,t.ShippingCharge," & _
            "t.PO,t.ContactPhoneNumber,t.ContactFAX,t.ContactEmailAddress,o.OriginType,o.OrderNumber," & _
            "CAST(COALESCE(tc.Taxable,0) AS bit) AS Taxable " & _
            "FROM tbInvoice AS t " & _
            "LEFT JOIN tbOrders AS o ON o.GUIDOrder=t.GUIDOrder " & _
            "LEFT JOIN tbTaxCode AS tc ON tc.GUIDTaxCode=t.GUIDTaxCode " & _
            "WHERE GUIDInvoice=@GUIDInvoice")

            Command.Parameters.AddWithValue("@GUIDInvoice", GUIDInvoice)
            'Create a dataset with one datatable
            Session.Connections.FillDataSet(DataSet, Command, "Header", False)

        End Using

        'Now the dataset has one data table,

        If MaxDetailRows > 0 Then
            'Get the first X detail rows - go for the ones that were actually shipped
            Using Command As New SqlClient.SqlCommand( _
                "SELECT TOP (@MaxRows) ProductID,t.Description,QtyShipped AS Quantity," & _
                "Price,CAST(COALESCE(tc.Taxable,0) AS bit) AS Taxable " & _
                "FROM tbInvoiceDetail AS t " & _
                "LEFT JOIN tbTaxCode AS tc ON tc.GUIDTaxCode=t.GUIDTaxCode " & _
                "WHERE GUIDInvoice=@GUIDInvoice AND SubLineNumber=0 " & _
                "AND QtyShipped>0 ORDER BY LineNumber")

                Command.Parameters.AddWithValue("@MaxRows", MaxDetailRows)
                Command.Parameters.AddWithValue("@GUIDInvoice", GUIDInvoice)

                ' Adds a second table, Detail, to the same DataSet. When MaxDetailRows is zero or
                ' negative this step is skipped, so callers must not assume Detail exists.
                Session.Connections.FillDataSet(DataSet, Command, "Detail", False)

            End Using
        End If
        Return DataSet

    End Function

    '	----------------------------------------------------------------------------
    '	Function:	GetOrderDetailsForCC
    '	Purpose:	Returns a dataset with the order header and the first
    '				scheduled detail rows.
    '---------------------------------------------------------------------------
    Friend Shared Function GetOrderDetailsForCC(ByVal Session As Session, _
      ByVal GUIDOrder As System.Guid, _
	  ByVal MaxDetailRows As Integer) As DataSet

        ' Same result shape as the invoice loader, built from order columns: SoldTo fields are
        ' aliased to BillTo, PendingShippingCharges to ShippingCharge, and CustID from tbCustomer
        ' to CustomerID. A missing customer or tax code leaves the row in place.
        Dim DataSet As New DataSet()
        'Get the header info SqlCommand    

        Using Command As New SqlClient.SqlCommand( _
            "SELECT OrderNumber AS DocNumber,c.CustID AS CustomerID,SoldToName AS BillToName," & _
            "SoldToCity AS BillToCity,SoldToState AS BillToState,SoldToZip AS BillToZip,SoldToCountry AS BillToCountry," & _
            "ShipToAddress1,ShipToAddress2,ShipToCity,ShipToState,ShipToZip,ShipToCountry,WebOrderNumber,PendingShippingCharges AS ShippingCharge," & _
            "PO,ContactPhoneNumber,ContactFAX,ContactEmailAddress,OriginType,CAST(COALESCE(tc.Taxable,0) AS bit) AS Taxable " & _
            "FROM tbOrders AS t LEFT JOIN tbCustomer AS c ON c.GUIDCustomer=t.GUIDCustomer " & _
            "LEFT JOIN tbTaxCode AS tc ON tc.GUIDTaxCode=t.GUIDTaxCode " & _
            "WHERE GUIDOrder=@GUIDOrder")

            Command.Parameters.AddWithValue("@GUIDOrder", GUIDOrder)
            Session.Connections.FillDataSet(DataSet, Command, "Header", False)
        End Using

        ' Zero or negative skips the detail query entirely, leaving only the Header table.
        If MaxDetailRows > 0 Then
            'Get the first X detail rows - go for the ones that are scheduled
            Using Command As New SqlClient.SqlCommand( _
                "SELECT TOP (@MaxRows) ProductID,t.Description,QtyScheduled AS Quantity," & _
                "Price,CAST(COALESCE(tc.Taxable,0) AS bit) AS Taxable " & _
                "FROM tbOrderDetail AS t " & _
                "LEFT JOIN tbTaxCode AS tc ON tc.GUIDTaxCode=t.GUIDTaxCode " & _
                "WHERE GUIDOrder=@GUIDOrder AND SubLineNumber=0 " & _
                "AND QtyScheduled>0 ORDER BY LineNumber")

                ' Counts scheduled rather than shipped quantity. Only top-level lines with
                ' QtyScheduled above 0 are returned, up to the limit, in LineNumber order.
                Command.Parameters.AddWithValue("@MaxRows", MaxDetailRows)
                Command.Parameters.AddWithValue("@GUIDOrder", GUIDOrder)

                Session.Connections.FillDataSet(DataSet, Command, "Detail", False)
            End Using
        End If

        Return DataSet
    End Function
End Class
End Namespace
