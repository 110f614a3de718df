' Fills a sales order's defaults from the customer's sold-to and ship-to records, and exposes the
' order type and status, where setting the type can also set the status.
' SetDefaultsFromShipToRecord gets the customer record sets through OpenCustomerRecords and works
' on clones of them. It copies addresses, tax code and category, instructions, salesperson, terms,
' branch, references, discount, shipping method and route into the data layer dl and the order's
' properties, then closes the clones. CustomerTypePK, OrderType and OrderStatus read and write the
' same dl fields, so their values change whenever defaults are reloaded.
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate.Util
Imports ACCTivateApp.ACCTivate.Sales
Imports CrystalDecisions.CrystalReports.Engine
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports DevExpress.XtraGrid.Columns

Namespace ACCTivateApp.ACCTivate.Documents
Partial Public Class SalesOrder
Implements INotifyPropertyChanged, IBusinessLogicObject, ISalesOrder

    ''' <summary>
    ''' The flag decides three things: whether the cached customer records are closed before being
    ''' replaced, whether a VAT tax code is taken from the ship-to row, and whether route and stop
    ''' number are reset. Most other defaults are overwritten on every call.
    ''' </summary>
    Private Sub SetDefaultsFromShipToRecord(ByVal CustomerPKOrShipToPKChanged As Boolean)
        'Obtain the default values from the Ship To record and
        'the Sold To record
        Dim rsSoldTo As ADODB.Recordset
        Dim rsSoldToInfo As ADODB.Recordset
        Dim rsShipTo As ADODB.Recordset
        Dim rsShipToInfo As ADODB.Recordset
        Dim TaxCategoryDefault As String
        Dim GUIDBranchNew As String


        ' m_CurrentCustomerRecords is replaced on every call below, but the previous set is closed
        ' first only when the flag is set.
        If CustomerPKOrShipToPKChanged Then
            If Not m_CurrentCustomerRecords Is Nothing Then
                m_CurrentCustomerRecords.Close()
            End If
        End If

        m_CurrentCustomerRecords = OpenCustomerRecords()
        ' ADO clones give separate cursors over the same rows, so the clones can be closed in the
        ' Finally block while m_CurrentCustomerRecords stays open for later use.
        rsSoldTo = m_CurrentCustomerRecords.rsCustomer.Clone
        rsSoldToInfo = m_CurrentCustomerRecords.rsCustomerInfo.Clone
        rsShipTo = m_CurrentCustomerRecords.rsShip.Clone
        rsShipToInfo = m_CurrentCustomerRecords.rsShipInfo.Clone

        Try


            ' With no customer, nothing is defaulted, but the Finally block still closes the
            ' clones.
            If CustomerPK <> "" Then
                ' SoldToOverride keeps a sold-to address that was entered by hand; concatenating
                ' with "" turns database nulls into empty strings.
                If Not SoldToOverride Then
                    'load the Sold To Address from the customer record
                    dl.SoldToAddress1 = "" & rsSoldTo.Fields("Address").Value
                    dl.SoldToAddress2 = "" & rsSoldTo.Fields("Address2").Value
                    dl.SoldToAddress3 = "" & rsSoldTo.Fields("Address3").Value
                    dl.SoldToAddress4 = "" & rsSoldTo.Fields("Address4").Value
                    dl.SoldToName = "" & rsSoldTo.Fields("CompanyName").Value
                    dl.SoldToCity = "" & rsSoldTo.Fields("City").Value
                    dl.SoldToState = "" & rsSoldTo.Fields("State").Value
                    dl.SoldToZip = "" & rsSoldTo.Fields("Zip").Value
                    dl.SoldToCountry = "" & rsSoldTo.Fields("Country").Value
                End If

                If Session.Company.IsVAT Then
                    ' For VAT companies the ship-to tax code is used only when the flag is set, a
                    ' ship-to row exists and its code is not null. In every other case the empty
                    ' Then branch leaves TaxCodePK as it is.
                    If Not CustomerPKOrShipToPKChanged OrElse
                       rsShipTo.EOF OrElse
                       IsDBNull(rsShipTo.Fields("GUIDTaxCode").Value) Then
                    Else
                        TaxCodePK = CStr(rsShipTo.Fields("GUIDTaxCode").Value)
                    End If
                Else
                    ' For non-VAT companies the customer's tax code fills in only an empty
                    ' TaxCodePK, so an order that already has a code keeps it.
                    If TaxCodePK = "" AndAlso
                    Not IsDBNull(rsSoldTo.Fields("GUIDTaxCode").Value) Then
                        TaxCodePK = CStr(rsSoldTo.Fields("GUIDTaxCode").Value)
                    End If
                End If


                If Not ShipToOverride Then
                    'load the ship to address from the shipping location
                    If rsShipTo.RecordCount <> 0 Then
                        ' Blank Attn, Address1, Address2, City and State mark a ship-to row that
                        ' means ship to the sold-to address. The address then comes from the
                        ' sold-to record, while GUIDLocation still comes from the ship-to row.
                        If rsShipTo.Fields("Attn").Value & "" = "" And
                           rsShipTo.Fields("Address1").Value & "" = "" And
                           rsShipTo.Fields("Address2").Value & "" = "" And
                           rsShipTo.Fields("City").Value & "" = "" And
                           rsShipTo.Fields("State").Value & "" = "" Then
                            'this is a special record which indicates ship to sold to
                            If ShipToPK = "" Then
                                ' The location is taken from the row only when no specific ship-to
                                ' has been chosen.
                                dl.GUIDLocation = CStr(rsShipTo.Fields("GUIDLocation").Value)
                            End If
                            ' The attention line is built from the sold-to name parts and cut to
                            ' 20 characters, the same limit applied to Attn below.
                            dl.ShipToAttn = Left(ConstructName(rsSoldTo.Fields("Salutation").Value,
                                                rsSoldTo.Fields("FirstName").Value,
                                                rsSoldTo.Fields("MiddleName").Value,
                                                rsSoldTo.Fields("LastName").Value,
                                                rsSoldTo.Fields("Suffix").Value), 20)
                            dl.ShipToAddress1 = "" & rsSoldTo.Fields("Address").Value
                            dl.ShipToAddress2 = "" & rsSoldTo.Fields("Address2").Value
                            dl.ShipToAddress3 = "" & rsSoldTo.Fields("Address3").Value
                            dl.ShipToAddress4 = "" & rsSoldTo.Fields("Address4").Value
                            dl.ShipToCity = "" & rsSoldTo.Fields("City").Value
                            dl.ShipToState = "" & rsSoldTo.Fields("State").Value
                            dl.ShipToZip = "" & rsSoldTo.Fields("Zip").Value
                            dl.ShipToCountry = "" & rsSoldTo.Fields("Country").Value
                        Else
                            If ShipToPK = "" Then
                                dl.GUIDLocation = "" & rsShipTo.Fields("GUIDLocation").Value
                            End If
                            dl.ShipToAttn = Left("" & rsShipTo.Fields("Attn").Value, 20)
                            dl.ShipToAddress1 = "" & rsShipTo.Fields("Address1").Value
                            dl.ShipToAddress2 = "" & rsShipTo.Fields("Address2").Value
                            dl.ShipToAddress3 = "" & rsShipTo.Fields("Address3").Value
                            dl.ShipToAddress4 = "" & rsShipTo.Fields("Address4").Value
                            dl.ShipToCity = "" & rsShipTo.Fields("City").Value
                            dl.ShipToState = "" & rsShipTo.Fields("State").Value
                            dl.ShipToZip = "" & rsShipTo.Fields("Zip").Value
                            dl.ShipToCountry = "" & rsShipTo.Fields("Country").Value
                        End If

                        ' Tax category falls back to the company option DefaultTaxCategory when
                        ' the ship-to row has none, and stays empty if that option is empty too.
                        TaxCategoryPK = "" & rsShipTo.Fields("GUIDTaxCategory").Value
                        If TaxCategoryPK = "" Then
                            TaxCategoryDefault = Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCategory")
                            If TaxCategoryDefault <> "" And TaxCategoryPK = "" Then
                                'get the default tax category
                                TaxCategoryPK = TaxCategoryDefault
                            End If
                        End If

                        'Clears the Ship To since none were found

                    Else
                        ' With no ship-to rows, the sold-to address is copied in and
                        ' ShipToOverride is set, so later calls take the override branch and keep
                        ' this copy.
                        If ShipToPK = "" Then
                            dl.GUIDLocation = ""
                        End If
                        If TaxCategoryPK = "" Then
                            TaxCategoryPK = ""
                        End If
                        'Resets the values to the same as Sold Tos since
                        'No ship to was found.
                        dl.ShipToAttn = ConstructName(rsSoldTo.Fields("Salutation").Value,
                                                rsSoldTo.Fields("FirstName").Value,
                                                rsSoldTo.Fields("MiddleName").Value,
                                                rsSoldTo.Fields("LastName").Value,
                                                rsSoldTo.Fields("Suffix").Value)
                        ShipToOverride = True
                        dl.ShipToAddress1 = "" & rsSoldTo.Fields("Address").Value
                        dl.ShipToAddress2 = "" & rsSoldTo.Fields("Address2").Value
                        dl.ShipToAddress3 = "" & rsSoldTo.Fields("Address3").Value
                        dl.ShipToAddress4 = "" & rsSoldTo.Fields("Address4").Value
                        dl.ShipToCity = "" & rsSoldTo.Fields("City").Value
                        dl.ShipToState = "" & rsSoldTo.Fields("State").Value
                        dl.ShipToZip = "" & rsSoldTo.Fields("Zip").Value
                        dl.ShipToCountry = "" & rsSoldTo.Fields("Country").Value
                    End If
                Else
                    ' With ShipToOverride set, the current ship-to address, location and tax
                    ' category are left as they are.
                    If ShipToPK = "" Then
                        ShipToPK = ""
                    End If
                    If TaxCategoryPK = "" Then
                        TaxCategoryPK = ""
                    End If
                End If
                'load the comment, shipping instructions, and special instructions
                If rsShipToInfo.RecordCount <> 0 Then
                    ' These three are cleared when there is no ship-to info row, so values from a
                    ' previous customer do not carry over.
                    Comment = "" & rsShipToInfo.Fields("Comment").Value
                    ShippingInstructions = "" & rsShipToInfo.Fields("ShippingInstructions").Value
                    SpecialInstructions = "" & rsShipToInfo.Fields("SpecialInstructions").Value
                Else
                    Comment = ""
                    ShippingInstructions = ""
                    SpecialInstructions = ""
                End If

                ' Salesperson and terms are always overwritten from the sold-to record; null terms
                ' become "".
                SalespersonPK = "" & rsSoldTo.Fields("GUIDSalesperson").Value
                TermsCodePK = CStr(IIf(IsDBNull(rsSoldTo.Fields("GUIDTerms").Value), "", rsSoldTo.Fields("GUIDTerms").Value))

                If Not rsSoldToInfo.EOF Then
                    ' The branch changes only when the customer info row has a non-empty branch;
                    ' otherwise the current branch stays.
                    GUIDBranchNew = "" & rsSoldToInfo.Fields("GUIDBranch").Value
                    If GUIDBranchNew <> "" Then
                        GUIDBranch = GUIDBranchNew
                    End If
                End If

                dl.GUIDCustomerType = "" & rsSoldTo.Fields("GUIDCustomerType").Value

                If Not rsSoldToInfo.EOF Then
                    ' The references are refreshed only when a customer info row exists, using ""
                    ' as the fallback value.
                    Reference = CStr(ValueOrDefault(rsSoldToInfo, "DefaultReference", ""))
                    Reference2 = CStr(ValueOrDefault(rsSoldToInfo, "DefaultReference2", ""))
                End If

                If Not rsShipToInfo.EOF Then
                    ' Without a ship-to info row, the current job number is kept.
                    JobNumber = "" & rsShipToInfo.Fields("DefaultJobNumber").Value
                End If
                If Not rsSoldToInfo.EOF Then
                    If Not IsDBNull(rsSoldToInfo.Fields("TradeDiscountPct").Value) Then
                        ' A null trade discount leaves InvoiceDiscountPercent unchanged. For
                        ' example, a customer with TradeDiscountPct 5 gives a percent of 5, and an
                        ' order with no DiscountType gets "%".
                        InvoiceDiscountPercent = CDec(rsSoldToInfo.Fields("TradeDiscountPct").Value)
                    End If
                End If
                If DiscountType = "" Then
                    DiscountType = "%"
                End If
                ' The marketing code is cleared on every call.
                MarketingCode = ""
                If rsShipToInfo.RecordCount <> 0 Then
                    ' ShipVia and FOB fall back to the OrderProcessing defaults independently. For
                    ' example, a blank ShipVia with FOB "Origin" gives the default ShipVia and FOB
                    ' "Origin".
                    If rsShipToInfo.Fields("ShipVia").Value & "" = "" Then
                        ShipVia = Session.Company.GetOptionStr("OrderProcessing", "DefaultShipVia")
                    Else
                        ShipVia = "" & rsShipToInfo.Fields("ShipVia").Value
                    End If
                    If rsShipToInfo.Fields("FOB").Value & "" = "" Then
                        FOB = Session.Company.GetOptionStr("OrderProcessing", "DefaultFOB")
                    Else
                        FOB = "" & rsShipToInfo.Fields("FOB").Value
                    End If
                Else
                    ShipVia = Session.Company.GetOptionStr("OrderProcessing", "DefaultShipVia")
                    FOB = Session.Company.GetOptionStr("OrderProcessing", "DefaultFOB")
                End If

                If CustomerPKOrShipToPKChanged Then
                    If Not rsShipToInfo.EOF Then
                        ' Route and stop number are reset only when the customer or ship-to
                        ' changed, so a plain reload keeps the current route.
                        dl.GUIDRoute = rsShipToInfo.Fields("GUIDRoute").Value & ""
                        dl.StopNumber = rsShipToInfo.Fields("StopNumber").Value
                    End If
                End If

                ' The contact default is applied after all the customer-based defaults above.
                SetContactToDefault()
            End If
        Finally
            ' Only the four clones are closed here; the shared customer records stay open until a
            ' later call with the flag set.
            rsSoldTo.Close()
            rsShipTo.Close()
            rsSoldToInfo.Close()
            rsShipToInfo.Close()
        End Try
    End Sub

    Public ReadOnly Property CustomerTypePK() As String Implements ISalesOrder.CustomerTypePK
        Get
            ' GUIDCustomerType is filled from the sold-to record by SetDefaultsFromShipToRecord.
            Return dl.GUIDCustomerType
        End Get
    End Property

    Public Property OrderType() As String Implements ISalesOrder.OrderType
        Get
            Return dl.Type
        End Get
        Set(ByVal Value As String)
            ' The type is stored first, and the Select below reads it back through the getter to
            ' decide how OrderStatus is defaulted.
            dl.Type = Value

            'Set the default order type based on the type of
            'invoice it is if none has been selected
            Select Case OrderType
                Case "O"
                    If OrderStatus = "" Then
                        ' A new order with no number gets the company DefaultOrderStatus when that
                        ' option is set; otherwise the status becomes "S". For example, a numbered
                        ' order with an empty status gets "S".
                        If Session.Company.GetOptionStr("OrderProcessing", "DefaultOrderStatus") <> "" And OrderNumber = "" Then
                            OrderStatus = Session.Company.GetOptionStr("OrderProcessing", "DefaultOrderStatus")
                        Else
                            OrderStatus = "S"
                        End If
                    End If
                Case "Q"
                    ' Only the statuses "", "S" and "B" are turned into "Q"; any other status is
                    ' kept.
                    If IsIn(OrderStatus, "", "S", "B") Then
                        OrderStatus = "Q" ' not booked, not shipped, can't be invoiced
                    End If
                Case "C"
                    ' Types "C" and "S" only fill an empty status with "S" and never replace an
                    ' existing one.
                    If OrderStatus = "" Then
                        OrderStatus = "S"
                    End If
                Case "S"
                    If OrderStatus = "" Then
                        OrderStatus = "S"
                    End If
                Case Else
                    ' Any other type raises a warning exception that names the value.
                    Throw New ACCTivateWarningException("Unknown order type '" & Value & "'")
            End Select
        End Set
    End Property

    Public Property OrderStatus() As String Implements ISalesOrder.OrderStatus
        Get
            ' Reads and writes pass straight through to dl without validation; the OrderType
            ' setter relies on this property.
            Return dl.OrderStatus
        End Get
        Set(ByVal Value As String)
            dl.OrderStatus = Value
        End Set
    End Property

End Class
End Namespace
