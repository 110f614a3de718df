Option Strict Off
Option Explicit On

Imports ACCTivateApp.ACCTivate.ReturnableDocument.ReturnableDocumentPublicMembers
Imports ACCTivateApp.ACCTivate.InvoicableDocument.InvoicableDocumentPublicMembers
Imports ACCTivateApp.ACCTivate.ReturnableDocumentHeader.ReturnableDocumentHeaderPublicMembers
Imports ACCTivateApp.ACCTivate.ReturnableDocumentDetail.ReturnableDocumentDetailPublicMembers
Imports ACCTivateApp.ACCTivate.SessionContext
Imports ADODB
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate.Documents

  Partial Public Class SalesOrder
    Implements ComponentModel.INotifyPropertyChanged, IBusinessLogicObject, ISalesOrder

    ''' <summary>
    ''' Determines if the order workflow status is valid in the context of the current order 
    ''' </summary>
    ''' <param name="GUIDOrderWorkFlowStatus">The order workflow status to be checked</param>
    ''' <returns>True if the workflow status specified is valid, False if it isn't</returns>
    Protected Function IsValidGUIDOrderWorkFlowStatus(GUIDOrderWorkFlowStatus As String) As Boolean
      ' Quotes and credits always have a null guid
      If OrderType = "C" OrElse OrderType = "Q" Then Return GUIDOrderWorkFlowStatus = ""

      ' After quotes and credits, an empty guid is never valid for other order types.
      If CStr2(GUIDOrderWorkFlowStatus) = "" Then Return False

      Dim dr As DataRow = m_Session.Company.GetOrderWorkFlowStatusRowFromGUID(GUIDOrderWorkFlowStatus)
      If dr Is Nothing Then Return False ' Workflow status not found

      ' Make sure the status is a valid value in the context of this order
      ' The Y (YTD) status doesn't apply to sales orders, it only applies to purchase orders
      Select Case OrderStatus
        ' Each of these order statuses accepts exactly one workflow status: X needs "/", B needs
        ' "O" and C needs "C".
        Case "X" : Return CStr2(dr("WorkFlowStatus")) = "/"
        Case "B" : Return CStr2(dr("WorkFlowStatus")) = "O"
        Case "C" : Return CStr2(dr("WorkFlowStatus")) = "C"
        ' Any other order status may use any workflow status except "/", "O" and "C".
        Case Else : Return Not Common.IsIn(CStr2(dr("WorkFlowStatus")), "/", "O", "C")
      End Select
    End Function

    ''' <summary>
    ''' Gets the workflow status of the order
    ''' </summary>
    ''' <value>A string containing the workflow status of the order</value>
    ''' <returns>The order workflow status as a string</returns>
    Public Property OrderWorkFlowStatus() As String Implements ISalesOrder.OrderWorkFlowStatus
      Get
        Return CStr2(m_Session.Company.GetOrderWorkFlowStatusRowFromGUID(GUIDOrderWorkFlowStatus).Value(Of String)("Abbreviation"))
      End Get
      Set(Value As String)
        Dim dr As DataRow
        ' The setter accepts either a guid or an abbreviation. Either way the guid from the
        ' matched row is stored, so an abbreviation never reaches the guid field.
        If IsGUID(Value) Then
          dr = m_Session.Company.GetOrderWorkFlowStatusRowFromGUID(Value)
        Else
          dr = m_Session.Company.GetOrderWorkFlowStatusRowFromAbbreviation(Value)
        End If
        If dr Is Nothing Then Throw New ACCTivateWarningException("Unknown Order Workflow Status '" & Value & "'")
        GUIDOrderWorkFlowStatus = ToStringGuid(dr("GUIDOrderWorkFlowStatus"))
      End Set
    End Property

    ''' <summary>
    ''' Gets the workflow status description of the order
    ''' </summary>
    ''' <value>A string containing the workflow status of the order</value>
    ''' <returns>The order workflow status as a string</returns>
    Public ReadOnly Property OrderWorkFlowStatusDescription() As String
      Get
        Return CStr2(m_Session.Company.GetOrderWorkFlowStatusRowFromGUID(GUIDOrderWorkFlowStatus).Value(Of String)("Description"))
      End Get
    End Property

    ''' <summary>
    ''' Gets the user who last changed the workflow status
    ''' </summary>
    ''' <value>A string containing the user who last changed the order's workflow status</value>
    ''' <returns>The user, as a string</returns>
    Public Property WorkFlowStatusChangedBy() As String Implements ISalesOrder.WorkFlowStatusChangedBy
      Get
        Return m_Row.WorkFlowStatusChangedBy
      End Get
      Set(value As String)
        m_Row.WorkFlowStatusChangedBy = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the date and time the workflow status was last changed
    ''' </summary>
    ''' <value>A variant containing the date/time the order's workflow status was last changed (datetime)</value>
    ''' <returns>The date and time, as a variant (datetime)</returns>
    Public Property WorkFlowStatusDate As Object
      Get
        Return m_Row.WorkFlowStatusDate
      End Get
      Set
        m_Row.WorkFlowStatusDate = Value
      End Set
    End Property
    ''' <summary>
    ''' The interface splits get and set. These private members forward to the public property so
    ''' both paths share one setter.
    ''' </summary>
    Private ReadOnly Property WorkFlowStatusDateImpl() As Object Implements ISalesOrder.WorkFlowStatusDate
      Get
        Return Me.WorkFlowStatusDate
      End Get
    End Property
    ''' <summary>
    ''' These members forward the interface's separate get and set to the public property.
    ''' </summary>
    Private Sub SetWorkFlowStatusDateImpl(Value As Object) Implements ISalesOrder.SetWorkFlowStatusDate
      Me.WorkFlowStatusDate = Value
    End Sub

    ''' <summary>
    ''' Gets the order's contract ID
    ''' </summary>
    ''' <value>The contract ID, as a string</value>
    Public Property ContractID As String Implements ISalesOrder.ContractID
      Get
        Return m_Row.ContractID
      End Get
      Set(Value As String)
        ' The comparison ignores case, so entering "abc" over a stored "ABC" changes nothing. The
        ' contract's PO, terms and discount are applied only when a different contract is chosen.
        If Not String.Equals(Value, m_Row.ContractID, StringComparison.InvariantCultureIgnoreCase) Then

          If Value <> "" Then

            ' The contract is looked up for the current customer only, so CustomerPK must be set
            ' before ContractID or the lookup fails.
            Dim SQL As String = "SELECT * FROM tbCustomerContract WHERE GUIDCustomer = " & DBQuote(CustomerPK, True) & " AND ContractID = " & DBQuote(Value, False)
            Dim dr As DataRow = Session.Connections.ReturnDataRow(SQL, "CustomerContract")

            If dr IsNot Nothing Then
              ' The stored ID comes from the database row, so the stored casing follows the
              ' database rather than the caller's input.
              m_Row.ContractID = CStr2(dr("ContractID"))

              Dim OrderPO As String = CStr2(dr("PO"))
              ' An empty PO on the contract leaves the order's existing PO in place.
              If OrderPO <> "" Then m_Row.PO = OrderPO

              Dim _GUIDTerms = dr("GUIDTerms")
              ' A null terms value on the contract leaves the order's terms unchanged. Setting
              ' through TermsCodePK also refreshes the terms description.
              If Not IsDBNull(_GUIDTerms) Then
                TermsCodePK = CStr2(_GUIDTerms)
              End If

              Dim _TradeDiscountPercent = dr("TradeDiscountPercent")
              If Not IsDBNull(_TradeDiscountPercent) Then
                ' The discount type is set to "%" so the contract's trade discount is applied as a
                ' percentage. An existing flat discount type is replaced.
                DiscountType = "%"
                InvoiceDiscountPercent = CDec2(_TradeDiscountPercent)
              End If

            Else
              ' An unknown contract throws, and the order keeps its previous contract ID and
              ' defaults.
              Throw New ACCTivateWarningException("Cannot find contract '" & Value & "'")
            End If
          Else
            ' Clearing the contract does not undo the PO, terms or discount copied from it
            ' earlier.
            m_Row.ContractID = ""
          End If
        End If
      End Set
    End Property


    ''' <summary>
    ''' get or set the order's terms code primary key
    ''' </summary>
    ''' <value>The terms code pk to set, as a string</value>
    ''' <remarks>The terms code pk is a guid string</remarks>
    Public Property TermsCodePK As String Implements ISalesOrder.TermsCodePK
      Get
        Return m_Row.GUIDTerms
      End Get
      Set(Value As String)
        ' Delegating to GUIDTerms keeps the stored terms description in step with the guid.
        GUIDTerms = Value
      End Set
    End Property


    ''' <summary>
    ''' get or set the order's terms primary key
    ''' </summary>
    ''' <value>Pk of the terms to set to, as a string</value>
    ''' <remarks>This is a guid string of the terms primary key</remarks>
    Public Property GUIDTerms As String
      Get
        Return m_Row.GUIDTerms
      End Get
      Set(Value As String)
        m_Row.GUIDTerms = Value
        ' The description is read through TermsCodePK, which returns m_Row.GUIDTerms. The guid must
        ' therefore be assigned on the line above before this lookup.
        m_Row.TermsDescription = CStr2(Session.Company.GetTermsCodeFromTermsCodePK(TermsCodePK).Value(Of String)("Description"))
      End Set
    End Property

    ''' <summary>
    ''' Gets the order's terms code
    ''' </summary>
    ''' <value>The terms code, as a string</value>
    ''' <returns>The terms code, as a string</returns>
    Public Property TermsCode As String Implements ISalesOrder.TermsCode
      Get
        Dim dr As DataRow = Session.Company.GetTermsCodeFromTermsCodePK(m_Row.GUIDTerms)
        If dr IsNot Nothing Then
          Return dr("TermsCode")
        Else
          Return ""
        End If
      End Get
      Set(Value As String)
        Dim dt As DataTable = Session.Company.TermsCode
        ' If several rows share this code, the first one is used.
        Dim dr() As DataRow = dt.Select("TermsCode = '" & PrepLIKEString(Value) & "'")
        ' Select returns an empty array when nothing matches, so UBound >= 0 means at least one
        ' row was found.
        If dr IsNot Nothing AndAlso UBound(dr) >= 0 Then
          ' Assigning through GUIDTerms also refreshes the terms description.
          GUIDTerms = DBGUIDToString(dr(0)("GUIDTerms"))
        Else
          Throw New ACCTivateWarningException("Unknown terms code '" & Value & "'")
        End If
      End Set
    End Property


    ''' <summary>
    ''' Gets the order's discount type
    ''' </summary>
    ''' <value>The discount type (" " or "%"), as a string</value>
    ''' <returns>The discount type (" " or "%"), as a string</returns>
    Public Property DiscountType As String Implements ISalesOrder.DiscountType
      Get
        Return m_Row.DiscountType
      End Get
      Set(Value As String)
        m_Row.DiscountType = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the order's marketing code
    ''' </summary>
    ''' <value>The marketing code, as a string</value>
    Public Property MarketingCode As String Implements ISalesOrder.MarketingCode
      Get
        Return m_Row.MarketingCode
      End Get
      Set(Value As String)
        m_Row.MarketingCode = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets the order's PO number (as entered by the user)
    ''' </summary>
    ''' <value>The PO number, as a string</value>
    Public Property PONumber As String Implements ISalesOrder.PONumber
      Get
        Return m_Row.PO
      End Get
      Set(Value As String)
        m_Row.PO = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets the order's tracking number (as entered by the user)
    ''' </summary>
    ''' <value>The tracking number, as a string</value>
    Public Property TrackingNumber As String Implements ISalesOrder.TrackingNumber
      Get
        Return m_Row.TrackingNumber
      End Get
      Set(Value As String)
        m_Row.TrackingNumber = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets the order's next invoice number to be assigned (parent, if child order)
    ''' </summary>
    ''' <value>The next invoice to be assigned, as a string</value>
    Public Property NextInvoiceNumber As String Implements ISalesOrder.NextInvoiceNumber
      Get
        Return m_Row.NextInvoiceNumber
      End Get
      Set(Value As String)
        m_Row.NextInvoiceNumber = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the order's next shipment number.
    ''' </summary>
    ''' <value>The next shipment number, as a long</value>
    Public Property NextShipmentNumber As Integer Implements ISalesOrder.NextShipmentNumber
      Get
        Return m_Row.NextShipmentNumber
      End Get
      Set(Value As Integer)
        m_Row.NextShipmentNumber = Value
      End Set
    End Property

    Public Property PackageWeight As Object
      Get
        Return m_Row.PackageWeight
      End Get
      Set
        m_Row.PackageWeight = Value
      End Set
    End Property
    ''' <summary>
    ''' These members forward the interface's separate get and set to the public property.
    ''' </summary>
    Private ReadOnly Property PackageWeightImpl() As Object Implements ISalesOrder.PackageWeight
      Get
        Return Me.PackageWeight
      End Get
    End Property
    Private Sub SetPackageWeightImpl(Value As Object) Implements ISalesOrder.SetPackageWeight
      Me.PackageWeight = Value
    End Sub

    Public Property DeliveredBy As String Implements ISalesOrder.DeliveredBy
      Get
        Return m_Row.DeliveredBy
      End Get
      Set(Value As String)
        m_Row.DeliveredBy = Value
      End Set
    End Property

    Public Property DeliveredTo As String Implements ISalesOrder.DeliveredTo
      Get
        Return m_Row.DeliveredTo
      End Get
      Set(Value As String)
        m_Row.DeliveredTo = Value
      End Set
    End Property

    Public Property DeliveryMiles As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ISalesOrder.DeliveryMiles
      Get
        Return m_Row.DeliveryMiles
      End Get
      Set(Value As Decimal)
        m_Row.DeliveryMiles = Value
      End Set
    End Property

    Public Property DeliveryDate As Object
      Get
        Return m_Row.DeliveryDate
      End Get
      Set
        m_Row.DeliveryDate = Value
      End Set
    End Property

    Public Property LastShipmentDate As Object
      Get
        Return m_Row.LastShipmentDate
      End Get
      Set
        m_Row.LastShipmentDate = Value
      End Set
    End Property
    Private ReadOnly Property DeliveryDateImpl() As Object Implements ISalesOrder.DeliveryDate
      Get
        Return Me.DeliveryDate
      End Get
    End Property
    Private Sub SetDeliveryDateImpl(Value As Object) Implements ISalesOrder.SetDeliveryDate
      Me.DeliveryDate = Value
    End Sub
    ''' <summary>
    ''' Gets the order's reference
    ''' </summary>
    ''' <value>The reference, as a string</value>
    Public Property Reference As String Implements ISalesOrder.Reference
      Get
        Return m_Row.Reference
      End Get
      Set(Value As String)
        m_Row.Reference = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets the order's second reference
    ''' </summary>
    ''' <value>The reference, as a string</value>
    Public Property Reference2 As String Implements ISalesOrder.Reference2
      Get
        Return m_Row.Reference2
      End Get
      Set(Value As String)
        m_Row.Reference2 = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the class guid
    ''' </summary>
    ''' <value>The class guid string</value>
    ''' <returns>The class guid as a string</returns>
    Public Property GUIDClass As String Implements ISalesOrder.GUIDClass
      Get
        Return m_Row.GUIDClass
      End Get
      Set(Value As String)
        m_Row.GUIDClass = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the class identifier
    ''' </summary>
    ''' <value>The class identifier as a string</value>
    ''' <returns>The class identifier as a string</returns>
    Public Property ClassID As String Implements ISalesOrder.ClassID
      Get
        If m_Row.GUIDClass = "" Then Return ""
        ' With class tracking off, the getter returns "" even when a class guid is stored.
        If Not Session.Company.GetOptionBool("OrderProcessing", "UseClassTracking") Then Return ""

        Dim dtClass As DataTable = Session.Connections.ReturnDataTable("SELECT Name FROM tbClass WHERE GUIDClass = '" & PrepLIKEString(m_Row.GUIDClass) & "'", "tbClass", False)
        If dtClass.Rows.Count > 0 Then
          Return dtClass.Rows(0)("Name")
        Else
          ' A stored guid with no matching class row throws instead of returning "".
          Throw New ACCTivateWarningException("Class not found")
        End If
      End Get
      Set(Value As String)
        ' With class tracking off, assignments are silently ignored and GUIDClass keeps its value.
        If Not Session.Company.GetOptionBool("OrderProcessing", "UseClassTracking") Then Exit Property

        Dim dtClass As DataTable = Session.Connections.ReturnDataTable("SELECT GUIDClass FROM tbClass WHERE Name = '" & PrepLIKEString(Value) & "'", "tbClass", False)
        If dtClass.Rows.Count > 0 Then
          ' If more than one class has this name, the first row returned is used.
          GUIDClass = DBGUIDToString(dtClass.Rows(0)("GUIDClass"))
        Else
          Throw New ACCTivateWarningException("Class '" & Value & "' not found")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the branch's guid
    ''' </summary>
    ''' <value>The modified branch guid to set to, as a string</value>
    ''' <returns>The branch guid string</returns>
    '''<remarks>
    ''' Branch IDs are always company specific.  They are not global like the customer types
    ''' (for example).  Thus, setting the branch guid is really not ever any good because it's
    ''' just an arbitrary guid.  Therefore, you should set the branch guid based on the
    ''' branch ID, which can be stored in a variable that is meant for that purpose and
    ''' then can be retrieved easily.
    '''</remarks>
    Public Property GUIDBranch As String Implements ISalesOrder.GUIDBranch
      Get
        Return m_Row.GUIDBranch
      End Get
      Set(Value As String)
        If Value = m_Row.GUIDBranch Then Return
        ' Clearing the branch skips the lookup and the currency check.
        If Value = "" Then
          m_Row.GUIDBranch = ""
          Exit Property
        End If

        Dim drNewBranch As DataRow = Session.Company.GetBranchRowFromGUIDBranch(Value)
        ' This throws a plain Exception, not the warning type used by the other lookups here.
        If drNewBranch Is Nothing Then Throw New Exception("Unknown branch '" & Value & "'.")

        ' With multicurrency on, the branch currency must match the customer's currency, so the
        ' customer must be set before the branch. Both sides are converted the same way before
        ' they are compared.
        If Session.Company.IsMulticurrencyEnabled Then
          If ToAdodbGuid(drNewBranch("GUIDCurrency")) & "" <> ToAdodbGuid(GetCustomerGUIDCurrency) & "" Then Throw New ACCTivateWarningException("Branch currency does not match the customer's currency.")
        End If

        ' The stored guid is taken from the branch row, not from the caller's string.
        m_Row.GUIDBranch = Common.IfNull(ToAdodbGuid(drNewBranch("GUIDBranch")), "", Nothing)
      End Set
    End Property


    ''' <summary>
    ''' Get or assign the order's branch id
    ''' </summary>
    ''' <value>The branch id to set to, as a string</value>
    ''' <returns>The branch id, as a string</returns>
    Public Property BranchID As String Implements ISalesOrder.BranchID
      Get
        Return Session.Company.GetBranchIDFromGUIDBranch(m_Row.GUIDBranch)
      End Get
      Set(Value As String)
        Dim NewBranchGuid As Object = ToAdodbGuid(Session.Company.GetGUIDBranchFromBranchID(Value))
        ' An unknown branch ID comes back as DBNull and is rejected here before GUIDBranch is
        ' touched.
        If IsDBNull(NewBranchGuid) Then Throw New ACCTivateWarningException(String.Format("Unknown branch ID '{0}'.", Value))
        ' Assigning through GUIDBranch means the unknown-branch and currency checks also apply
        ' when a branch ID is set.
        GUIDBranch = NewBranchGuid
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the order's job number
    ''' </summary>
    ''' <value>The job number, as a string</value>
    Public Property JobNumber As String Implements ISalesOrder.JobNumber
      Get
        Return m_Row.JobNumber
      End Get
      Set(Value As String)
        m_Row.JobNumber = Value
      End Set
    End Property

    ''' <summary>
    ''' get or set the salesperson primary key
    ''' </summary>
    Public Property SalespersonPK As String Implements ISalesOrder.SalespersonPK
      Get
        Return m_Row.GUIDSalesperson
      End Get
      Set(Value As String)
        m_Row.GUIDSalesperson = Value
      End Set
    End Property


    ''' <summary>
    ''' Gets or sets the Salesperson guid
    ''' </summary>
    ''' <value>The salesperson guid, as a string</value>
    ''' <returns>The salesperson guid, as a string</returns>
    Public Property GUIDSalesperson As String
      Get
        Return m_Row.GUIDSalesperson
      End Get
      Set(Value As String)
        m_Row.GUIDSalesperson = Value
      End Set
    End Property


    ''' <summary>
    ''' Gets or assign the order's Salesperson
    ''' </summary>
    ''' <value>The Salesperson id to assign, as a string</value>
    ''' <returns>The Salesperson id, as a string</returns>
    Public Property SalespersonID As String Implements ISalesOrder.SalespersonID
      Get
        ' With no salesperson set, the getter returns "" without querying the database.
        If m_Row.GUIDSalesperson = "" Then Return ""
        Dim rst As Recordset
        Dim SQL As String
        Dim ReturnValue As String = ""

        SQL = "Select SalespersonID From tbSalespersonInfo Where GUIDSalesperson='" & PrepLIKEString(m_Row.GUIDSalesperson) & "'"
        rst = Session.Connections.ReturnDisconnectedReadonlyRS(SQL)
        Try
          ' Concatenating with "" turns a null field into an empty string.
          If Not rst.EOF Then ReturnValue = "" & rst.Fields("SalespersonID").Value
        Finally
          ' Closing in Finally releases the recordset even if reading the field throws.
          rst.Close()
        End Try
        Return ReturnValue
      End Get
      Set(Value As String)
        Dim NewSalespersonGuid As String = ""
        Dim rst As Recordset
        Dim SQL As String

        SQL = "Select GUIDSalesperson From tbSalespersonInfo Where SalespersonID='" & PrepLIKEString(Value) & "'"
        rst = Session.Connections.ReturnDisconnectedReadonlyRS(SQL)
        Try
          ' Concatenating with "" turns a null field into an empty string.
          If Not rst.EOF Then NewSalespersonGuid = "" & rst.Fields("GUIDSalesperson").Value
        Finally
          ' Closing in Finally releases the recordset even if reading the field throws.
          rst.Close()
        End Try

        ' An unknown salesperson ID leaves the guid empty, so the salesperson is cleared rather
        ' than an error raised. Unknown branch, class and terms values throw instead.
        SalespersonPK = NewSalespersonGuid
      End Set
    End Property

    ''' <summary>
    ''' Gets the order entered by id
    ''' </summary>
    Public Property EnteredBy As String Implements ISalesOrder.EnteredBy
      Get
        Return m_Row.EnteredBy
      End Get
      Set(Value As String)
        m_Row.EnteredBy = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets the order's entry date
    ''' </summary>
    ''' <value>The entry date, as a Date</value>
    ''' <returns>The entry date (datetime)</returns>
    ''' <remarks>For mobile
    ''' </remarks>
    Public ReadOnly Property EntryDate As Date Implements ISalesOrder.EntryDate
      Get
        Return m_Row.EntryDate
      End Get
    End Property

    ''' <summary>
    ''' Sets the order's entry date (very rare, should ordinarily be set when entered) 
    ''' </summary>
    ''' <value>The entry date (datetime) to be assigned</value>
    ''' <remarks> used in the interface implementation
    ''' </remarks>
    Private Sub SetEntryDateImpl(Value As Object) Implements ISalesOrder.SetEntryDate
      ' EntryDate is read-only in public, so this interface method is the only write path here.
      m_Row.EntryDate = Value
    End Sub

    Private ReadOnly Property UpdatedDateImpl() As Object Implements ISalesOrder.UpdatedDate
      Get
        Return m_Row.UpdatedDate
      End Get
    End Property

    Private Sub SetUpdatedDateImpl(Value As Object) Implements ISalesOrder.SetUpdatedDate
      ' The flag is set with the value so the order records that this updated date was supplied by
      ' the caller.
      ManualUpdatedDate = True
      m_Row.UpdatedDate = Value
    End Sub

    Public Property RequestedShipDate As Object
      Get
        Return m_Row.RequestedShipDate
      End Get
      Set
        m_Row.RequestedShipDate = Value
      End Set
    End Property
    Private ReadOnly Property RequestedShipDateImpl() As Object Implements ISalesOrder.RequestedShipDate
      Get
        Return Me.RequestedShipDate
      End Get
    End Property
    Private Sub SetRequestedShipDateImpl(Value As Object) Implements ISalesOrder.SetRequestedShipDate
      Me.RequestedShipDate = Value
    End Sub

    Public Property QuotedDaysToShip As Object
      Get
        Return m_Row.QuotedDaysToShip
      End Get
      Set
        m_Row.QuotedDaysToShip = Value
      End Set
    End Property
    Private ReadOnly Property QuotedDaysToShipImpl() As Object Implements ISalesOrder.QuotedDaysToShip
      Get
        Return Me.QuotedDaysToShip
      End Get
    End Property
    Private Sub SetQuotedDaysToShip(Value As Object) Implements ISalesOrder.SetQuotedDaysToShip
      Me.QuotedDaysToShip = Value
    End Sub


    Public Property ShipmentPromisedDate As Object
      Get
        Return m_Row.ShipmentPromisedDate
      End Get
      Set
        m_Row.ShipmentPromisedDate = Value
      End Set
    End Property
    Private ReadOnly Property ShipmentPromisedDateImpl() As Object Implements ISalesOrder.ShipmentPromisedDate
      Get
        Return Me.ShipmentPromisedDate
      End Get
    End Property
    Private Sub SetShipmentPromisedDate(Value As Object) Implements ISalesOrder.SetShipmentPromisedDate
      Me.ShipmentPromisedDate = Value
    End Sub
    Public Property DontShipAfterDate As Object
      Get
        Return m_Row.DontShipAfter
      End Get
      Set
        m_Row.DontShipAfter = Value
      End Set
    End Property
    Private ReadOnly Property DontShipAfterDateImpl() As Object Implements ISalesOrder.DontShipAfterDate
      Get
        Return Me.DontShipAfterDate
      End Get
    End Property
    Private Sub SetDontShipAfterDateImpl(Value As Object) Implements ISalesOrder.SetDontShipAfterDate
      Me.DontShipAfterDate = Value
    End Sub

    Public Property DontShipBeforeDate As Object
      Get
        Return m_Row.DontShipBefore
      End Get
      Set
        m_Row.DontShipBefore = Value
      End Set
    End Property
    Private ReadOnly Property DontShipBeforeDateImpl() As Object Implements ISalesOrder.DontShipBeforeDate
      Get
        Return Me.DontShipBeforeDate
      End Get
    End Property
    Private Sub SetDontShipBeforeDateImpl(Value As Object) Implements ISalesOrder.SetDontShipBeforeDate
      Me.DontShipBeforeDate = Value
    End Sub

    Public Property GUIDLocation As String Implements ISalesOrder.GUIDLocation
      Get
        Return m_Row.GUIDLocation
      End Get
      Set(Value As String)
        ' Delegating to ShipToPK means setting the location also resets the override and reloads
        ' the ship-to defaults.
        ShipToPK = Value
      End Set
    End Property

    Public Property ShipToPK As String Implements ISalesOrder.ShipToPK
      Get
        Return m_Row.GUIDLocation
      End Get
      Set(Value As String)
        ' A Nothing value skips this check, so assigning Nothing always clears the location,
        ' resets the override and reloads defaults, even when the stored guid is also Nothing.
        If Value IsNot Nothing AndAlso Value = m_Row.GUIDLocation Then Return

        ' The order of these steps matters. The guid is stored first so the defaults are read from
        ' the new location. The override flag is written to the field, not through ShipToOverride,
        ' so that setter does not also reload defaults. The single reload below then runs with its
        ' first argument True.
        m_Row.GUIDLocation = Value
        m_Row.ShipToOverride = False
        SetDefaultsFromShipToRecord(True, False)
      End Set
    End Property


    ''' <summary>
    ''' Gets or sets a location with a particular id.
    ''' </summary>
    ''' <value>A string containing a ship to location id for this order</value>
    ''' <returns>A string containing the ship to location id for this order</returns>
    ''' <remarks>For the GP and QB import functions, etc.
    ''' </remarks>
    Public Property ShipToID As String Implements ISalesOrder.ShipToID
      Get
        Return Customer.GetLocationIDFromGUIDCustomerAndGUIDLocation(Session, StringToDBGUID(m_Row.GUIDCustomer), StringToDBGUID(m_Row.GUIDLocation))
      End Get
      Set(Value As String)
        ' Concatenating with "" turns a Nothing result into an empty string before it is passed to
        ' ShipToPK.
        ShipToPK = DBGUIDToString(Customer.GetGUIDLocationFromGUIDCustomerAndLocationID(Session, GUIDCustomer, Value)) & ""
      End Set
    End Property


    ''' <summary>
    ''' Gets or sets whether the EndUser has been overridden/changed (i.e, whether the header
    ''' information has been changed from what is on the company pass through 
    ''' </summary>
    ''' <value>Whether the ship to was overridden, as a boolean</value>
    ''' <returns>Whether the ship to was overridden, as a boolean</returns>
    Public Property ShipToOverride As Boolean Implements ISalesOrder.ShipToOverride
      Get
        Return m_Row.ShipToOverride
      End Get
      Set(Value As Boolean)
        ' Without this early exit, setting False when already False would reload the defaults
        ' again and overwrite current values.
        If Value = m_Row.ShipToOverride Then Exit Property
        m_Row.ShipToOverride = Value
        ' Switching the override off reloads every ship-to field from the location record and
        ' discards manual edits. Switching it on keeps the current values.
        If Not m_Row.ShipToOverride Then SetDefaultsFromShipToRecord(False, False)
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the override description
    ''' </summary>
    ''' <value>The ship to description, as a string</value>
    ''' <returns>The ship to description, as a string</returns>
    Public Property ShipToDescription As String Implements ISalesOrder.ShipToDescription
      Get
        Return m_Row.ShipToDescription
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToDescription Then
          ' The override is set first. Turning it on never reloads fields, so the value written
          ' next is kept.
          ShipToOverride = True
          m_Row.ShipToDescription = Value
        End If
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the override end user attention
    ''' </summary>
    ''' <value>The ship to attn, as a string</value>
    ''' <returns>The ship to attn, as a string</returns>
    Public Property ShipToAttention As String Implements ISalesOrder.ShipToAttention
      Get
        Return m_Row.ShipToAttn
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToAttn Then
          ' The override is set first. Turning it on never reloads fields, so the value written
          ' next is kept.
          ShipToOverride = True
          m_Row.ShipToAttn = Value
        End If
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the override end user address lines 1 through 4, city, state, zip
    ''' </summary>
    Public ReadOnly Property ShipToAddress As SalesOrderShipToAddress
      Get
        ' Each read returns a new wrapper around this order, so values are read from the order at
        ' the time of use.
        Return New SalesOrderShipToAddress(Me)
      End Get
    End Property
    Private ReadOnly Property ShipToAddressImpl() As ACCTivateAppInterfaces.IAddressBase Implements ACCTivateAppInterfaces.ISalesOrder.ShipToAddress
      Get
        Return Me.ShipToAddress
      End Get
    End Property

#Region "Address Facets"
    Public Property ShipToAddress1 As String Implements ISalesOrder.ShipToAddress1
      Get
        Return m_Row.ShipToAddress1
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToAddress1 Then
          ' Unlike description and attention, any address change also sets
          ' OrderedAmountsInvalidated as well as the override.
          OrderedAmountsInvalidated = True
          ShipToOverride = True
          m_Row.ShipToAddress1 = Value
        End If
      End Set
    End Property

    Public Property ShipToAddress2 As String Implements ISalesOrder.ShipToAddress2
      Get
        Return m_Row.ShipToAddress2
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToAddress2 Then
          OrderedAmountsInvalidated = True
          ShipToOverride = True
          m_Row.ShipToAddress2 = Value
        End If
      End Set
    End Property

    Public Property ShipToAddress3 As String Implements ISalesOrder.ShipToAddress3
      Get
        Return m_Row.ShipToAddress3
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToAddress3 Then
          OrderedAmountsInvalidated = True
          ShipToOverride = True
          m_Row.ShipToAddress3 = Value
        End If
      End Set
    End Property

    Public Property ShipToAddress4 As String Implements ISalesOrder.ShipToAddress4
      Get
        Return m_Row.ShipToAddress4
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToAddress4 Then
          OrderedAmountsInvalidated = True
          ShipToOverride = True
          m_Row.ShipToAddress4 = Value
        End If
      End Set
    End Property

    Public Property ShipToCity As String Implements ISalesOrder.ShipToCity
      Get
        Return m_Row.ShipToCity
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToCity Then
          OrderedAmountsInvalidated = True
          ShipToOverride = True
          m_Row.ShipToCity = Value
        End If
      End Set
    End Property

    Public Property ShipToState As String Implements ISalesOrder.ShipToState
      Get
        Return m_Row.ShipToState
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToState Then
          OrderedAmountsInvalidated = True
          ShipToOverride = True
          m_Row.ShipToState = Value
        End If
      End Set
    End Property

    Public Property ShipToZip As String Implements ISalesOrder.ShipToZip
      Get
        Return m_Row.ShipToZip
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToZip Then
          OrderedAmountsInvalidated = True
          ShipToOverride = True
          m_Row.ShipToZip = Value
        End If
      End Set
    End Property

    Public Property ShipToCountry As String Implements ISalesOrder.ShipToCountry
      Get
        Return m_Row.ShipToCountry
      End Get
      Set(Value As String)
        If Value <> m_Row.ShipToCountry Then
          OrderedAmountsInvalidated = True
          ShipToOverride = True
          m_Row.ShipToCountry = Value
        End If
      End Set
    End Property

#End Region

  End Class

End Namespace
