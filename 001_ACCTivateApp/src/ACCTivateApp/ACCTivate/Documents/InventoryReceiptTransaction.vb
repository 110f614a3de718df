Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Documents

''' <summary>
''' A receipt transaction's lines come from a purchase order's outstanding lines. It keeps the PO
''' lines and a lookup from product and alternate codes to PO line indexes.
''' </summary>
Public Class InventoryReceiptTransaction
    Inherits InventoryTransaction

#Region "Member variables"
    ''' <summary>
    ''' The PO lines are cached here. GetPODetails refills this each time SetPONumber runs with a
    ''' non-empty number.
    ''' </summary>
    Private m_PODetails As DataTable
    ''' <summary>
    ''' Keys compare case-insensitively in the current culture. Values are row indexes into
    ''' m_PODetails, so the two must always be rebuilt together.
    ''' </summary>
    Private m_POAlternateIDMapping As Dictionary(Of String, List(Of Integer))
#End Region

#Region "Constructors"

    '-----------------------------------------------------------------------------------------
    ' _Init
    '
    ' Purpose:	Initializes a new object instance
    '
    '-----------------------------------------------------------------------------------------
    Friend Sub New(ByVal InvSession As InventorySession)
        MyBase.New(InvSession)
    End Sub

    '-----------------------------------------------------------------------------------------
    ' _Init
    '
    ' Purpose:	Initializes a new object instance
    '
    '-----------------------------------------------------------------------------------------
    Friend Sub New(ByVal InvSession As InventorySession, _
                    ByVal Row As DataRow)
        MyBase.New(InvSession, Row)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Shadows the base method so callers get the receipt detail type. The cast holds because both
    ''' CreateDetailInternal overloads below build only InventoryReceiptDetail.
    ''' </summary>
    Public Shadows Function CreateDetail() As InventoryReceiptDetail
        Return CType(MyBase.CreateDetail(), InventoryReceiptDetail)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateDetail
    '
    ' Purpose:	Creates a new InventoryReceiptDetail object from the underlying datarow
    '
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateDetailInternal( _
            ByVal Row As DataRow) As InventoryDetail
        Return New InventoryReceiptDetail(Me, Row)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateDetail
    '
    ' Purpose:	Creates a new InventoryReceiptDetail object 
    '
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateDetailInternal() _
            As InventoryDetail
        Return New InventoryReceiptDetail(Me)
    End Function

#End Region

#Region "Properties"

    '-----------------------------------------------------------------------------------------
    ' PODetails
    '
    ' Purpose:	Returns datatable of PODetail records associated with PONumber.
    '           If there are no associated lines, null is returned.
    '
    '-----------------------------------------------------------------------------------------
    Public ReadOnly Property PODetails() As DataTable
        Get
            ' Once loaded, the cached table is returned without checking the database again.
            If m_PODetails IsNot Nothing Then
                Return m_PODetails
            ElseIf PONumber <> "" Then
                ' Loading here also rebuilds POAlternateIDMapping, so the first read of this
                ' property fills both.
                Return GetPODetails()
            Else
                Return Nothing
            End If
        End Get
    End Property

    '-----------------------------------------------------------------------------------------
    ' POAlternateIDMapping
    '
    ' Purpose:	Returns dictionary with alt id as key, list of relevant PODetails as value
    '           If alt id has no associated product, it is ignored in this dictionary
    '
    '-----------------------------------------------------------------------------------------
    Public ReadOnly Property POAlternateIDMapping() As Dictionary(Of String, List(Of Integer))
        Get
            ' This is Nothing until the PO lines have been loaded, through either PODetails or
            ' SetPONumber.
            Return m_POAlternateIDMapping
        End Get
    End Property

#End Region

#Region "Helper Functions"

    '-----------------------------------------------------------------------------------------
    ' GetPODetails 
    '
    ' Purpose: Fills the POdetails member
    '
    '-----------------------------------------------------------------------------------------
    Private Function GetPODetails() As DataTable
        ' Get PO Detail lines
        m_PODetails = PO.GetPODetailsByPONumber(InvSession.Session, PONumber).Tables("PODetail")

        ' Map each alternate ID (could more likely be sku or supplier alt id) to the PODetail lines it belongs to
        m_POAlternateIDMapping = GetPOAlternateProductIDs()

        Return m_PODetails
    End Function

    '-----------------------------------------------------------------------------------------
    ' SetPONumber
    '
    ' Purpose:	Sets a new value for the PONumber property.  Used instead of straight property
    '           assignment to enable option of skipping PODetail setup.
    '
    '-----------------------------------------------------------------------------------------
    Public Function SetPONumber(ByVal Value As String, ByVal CreateDetails As Boolean) As DataTable
        ' A different, non-empty number discards all current lines and reloads the PO header. The
        ' same number skips that step but still reloads the PO lines, and with CreateDetails adds
        ' new lines beside the existing ones. An empty Value clears only PONumber and VendorName.
        Dim Reader As SqlDataReader = Nothing
        Dim GUIDVendor As Guid
        Dim GUIDWarehouse As String
        Dim VendorName As String
        Dim GUIDPO As Guid
        Dim Row As DataRow
        Dim PODetail As InventoryReceiptDetail
        Dim PartialSerialOrLot As Boolean = True

        If Value <> "" AndAlso Value <> PONumber Then

            ' Delete all the existing detail lines
            For Each Detail As InventoryDetail In m_CurrentDetails.ToList
                ' Iterates a copy, so deleting lines does not alter the collection being
                ' enumerated.
                Detail.Delete()
            Next

            ' Find the appropriate PO
            Reader = PO.FindPOByNumber(InvSession.Session, Value)
            Try
                ' An unknown PO number throws before any header field is written, but the lines
                ' deleted above stay deleted.
                If Reader.Read Then
                    ' Get some attributes
                    GUIDPO = CType(Reader("GUIDPO"), Guid)
                    ' Appending "" turns a null result into an empty string before it is stored on
                    ' the row.
                    GUIDWarehouse = Common.DBGUIDToString(Reader("GUIDWarehouse")) & ""
                    ' Keeps the number as stored on the PO rather than the text passed in.
                    Value = Reader("PONumber") & ""
                    ExchangeRate = CType(Reader("ExchangeRate"), Decimal)
                    GUIDVendor = CType(Reader("GUIDVendor"), Guid)
                    ' The PO reader is closed before the variable is reused for the vendor lookup.
                    ' The Finally then closes whichever reader is still held.
                    Reader.Close()
                    Reader = Nothing

                    ' Get vendor name
                    Reader = Common.FindVendorByGUID(InvSession.Session, GUIDVendor)
                    VendorName = Reader("Name") & ""
                Else
                    Throw New ACCTivateException("PO '" & Value & "' not found")
                End If
            Finally
                ' Always close the reader
                If Reader IsNot Nothing Then
                    Reader.Close()
                End If
            End Try

            ' Write values to the datarow
            m_InvTransactionRow.PONumber = Value
            m_InvTransactionRow.GUIDWarehouse = GUIDWarehouse
            m_InvTransactionRow.GUIDVendor = Common.DBGUIDToString(GUIDVendor) & ""
            m_InvTransactionRow.VendorName = VendorName
        End If

        ' This runs for a new number and also when Value equals the current PONumber.
        If Value <> "" Then

            ' Get the PODetails
            GetPODetails()

            ' If we're creating the details, create one for each PODetail 
            If CreateDetails Then
                ' Makes one receipt line per PO line. Lines with zero outstanding are not skipped
                ' here; DeleteZeroQtyLines removes zero-quantity lines.
                For Each Row In m_PODetails.Rows
                    ' Only receive whole numbers for serialized or lot tracked items...
                    If (PartialSerialOrLot And Common.IsIn(Common.DefaultIfNull(Row("InventoryControlType"), "S"), "#")) Then
                        ' Splits the outstanding quantity into lines of 1 or -1. For example, 3.7
                        ' becomes 3 and gives three lines of 1, and -2 gives two lines of -1. A
                        ' zero quantity gives Sign 0 and no lines.
                        Dim RowQty As Decimal = Int(Common.ZeroIfNull(Row("QuantityOutstanding")))
                        Dim Sign As Integer = Math.Sign(RowQty)
                        While Not RowQty * Sign < 1
                            PODetail = CreateDetailFromPODetail(Row)
                            PODetail.Quantity = Sign
                            RowQty -= Sign
                        End While
                    Else
                        ' ... otherwise create a detail record with the full PO line's qty outstanding
                        PODetail = CreateDetailFromPODetail(Row)
                    End If
                Next
            End If
        Else

            ' Otherwise, clear out the PONumber and VendorName
            m_InvTransactionRow.PONumber = ""
            m_InvTransactionRow.VendorName = ""
        End If

        ' When Value is empty this is whatever table was loaded before, possibly Nothing.
        Return m_PODetails
    End Function

    '-----------------------------------------------------------------------------------------
    ' GetPOAlternateProductIDs 
    '
    ' Purpose: Fills POAlternateIDMapping variable
    '
    '-----------------------------------------------------------------------------------------
    Private Function GetPOAlternateProductIDs() As Dictionary(Of String, System.Collections.Generic.List(Of Integer))
        ' With no PO lines loaded the function ends without a Return, so it yields Nothing.
        If m_PODetails IsNot Nothing Then

            ' Loop through each of the pos
            Dim PODetails As Data.DataRowCollection = Me.m_PODetails.Rows
            ' Case-insensitive, so a code matches its PO lines whatever its letter case.
            Dim AlternateIDMapping As New Dictionary(Of String, System.Collections.Generic.List(Of Integer))(StringComparer.CurrentCultureIgnoreCase)

            For i As Integer = 0 To PODetails.Count - 1

                ' Get the main product ID
                Dim ProductID As String = PODetails(i).Field(Of String)("ProductID")

                ' Get a list of alternate ids (includes mfg and vendor specific alts)
                Dim AlternateIDs As New Dictionary(Of String, Generic.List(Of String))(StringComparer.CurrentCultureIgnoreCase)

                If Not AlternateIDs.ContainsKey(ProductID) Then
                    Dim AllIDs As New Generic.List(Of String)
                    AllIDs.Add(ProductID)

                    ' Combines product alternates that have no GUIDLink with this vendor's
                    ' non-empty supplier codes. UNION removes duplicates across the two. The
                    ' result column takes the first SELECT's name, AltProductID, which the read
                    ' below depends on.
                    Using Comm As New SqlCommand(String.Format("SELECT AltProductID FROM tbProductAlt WHERE GUIDProduct=@GUIDProduct AND GUIDLink IS NULL " & _
                                                                "UNION SELECT VendorProductID FROM tbProductSupplier WHERE GUIDProduct=@GUIDProduct AND {0}=@VendorPK AND VendorProductID IS NOT NULL AND VendorProductID<>''", "GUIDVendor"))
                        Comm.Parameters.AddWithValue("@GUIDProduct", PODetails(i)("GUIDProduct"))
                        Comm.Parameters.AddWithValue("@VendorPK", GUIDVendor)

                        With Session.Connections.ReturnDataTable(Comm, "Alternates", False)
                            ' The main ProductID stays first, ahead of its alternates.
                            AllIDs.AddRange(From r As DataRow In .Rows
                                            Select r.Field(Of String)("AltProductID"))
                        End With
                    End Using

                    AlternateIDs.Add(ProductID, AllIDs)
                End If

                ' Add each alt product id key (unique) once to the output
                For Each ID As String In AlternateIDs(ProductID)
                    If Not AlternateIDMapping.ContainsKey(ID) Then
                        AlternateIDMapping.Add(ID, New Generic.List(Of Integer))
                    End If
                    AlternateIDMapping.Item(ID).Add(i)
                Next
            Next
            Return AlternateIDMapping
        End If
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateDetailFromPODetail Public Function
    '
    ' Purpose:	Creates a InventoryReceiptDetail object from a PODetail record.  This 
    '   function assumes that it is being called on a read/write transaction.
    '-----------------------------------------------------------------------------------------
    Friend Function CreateDetailFromPODetail(ByVal PODetail As DataRow) As InventoryReceiptDetail
        Dim Detail As InventoryReceiptDetail = CreateDetail()

        ' Fill in the data row
        Detail.DataRow.GUIDPODetail = Common.DBGUIDToString(PODetail("GUIDPODetail")) & ""
        ' A null line number goes through CInt(Nothing), which gives 0.
        Detail.POLineNumber = CInt(Common.DefaultIfNull(PODetail("LineNumber"), Nothing))
        Detail.GUIDProduct = Common.DBGUIDToString(PODetail("GUIDProduct")) & ""
        Detail.DataRow.ProductID = PODetail("ProductID") & ""
        Detail.DataRow.Description = PODetail("Description") & ""
        Detail.DataRow.VendorProductID = PODetail("SupplierProductID") & ""
        Detail.DataRow.Description = PODetail("Description") & ""
        Detail.DataRow.Unit = PODetail("Unit") & ""
        ' For "#" items the display unit is the stock unit with factor 1, so displayed and stock
        ' quantities stay equal.
        Detail.DataRow.DisplayUnit = CStr(If(Detail.InventoryControlType = "#", PODetail("Unit") & "", PODetail("DisplayUnit") & ""))
        Detail.DataRow.DisplayUnitFactor = If(Detail.InventoryControlType = "#", 1D, PODetail("DisplayUnitFactor") & "")
        Detail.DataRow.UnitCost = PODetail("PriceRequested")
        Detail.DataRow.CostUnit = PODetail("Unit") & ""

        ' In case we are interacting with a partial quantity receipt, we want to make sure the random qty is an integer in the transaction detail
        If Detail.InventoryControlType = "#" Then
            ' Math.Sign gives -1, 0 or 1. For example, 5 outstanding gives a line quantity of 1.
            Detail.Quantity = Math.Sign(PODetail("QuantityOutstanding"))
        Else
            Detail.Quantity = PODetail("QuantityOutstanding")
        End If

        ' Return the detail
        Return Detail
    End Function

#End Region

#Region "overrides"
    ' Inherited via Base Class 
    Public Overrides Property PONumber As String
        Get
            Return MyBase.PONumber
        End Get
        Set(ByVal value As String)
            ' Assigning the current number does nothing. Any other value, including "", goes
            ' through SetPONumber with line creation turned on.
            If value <> PONumber Then
                SetPONumber(value, True)
            End If
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Removes every line whose Quantity is 0. The matches are copied with ToList first, so
    ''' deleting does not disturb the query being enumerated.
    ''' </summary>
    Public Sub DeleteZeroQtyLines()
        For Each Line As InventoryDetail In (From d As InventoryDetail In MyBase.m_CurrentDetails
                                             Where d.Quantity = 0).ToList
            Line.Delete()
        Next
    End Sub
#End Region

End Class

End Namespace
