' Imports X12 850 purchase-order files from a partner mailbox whose format is NCR and answers each
' file with a 997 acknowledgement. ProcessMailBox walks the mailbox and hands each file that
' passes IsValidNCRX12850File to ProcessFile. ProcessFile checks the warehouse option, the
' customer and the envelope, writes the acknowledgement, and then reads segments. On each BEG,
' Header_Fill, Details_Fill and ShipToInfo_Fill read forward into nested header, detail and
' destination objects; they share one Fields array and a ByRef LineCount, so the reader position
' stays consistent between them. Orders_Write then writes one sales order per destination inside a
' single transaction, and the transaction set's control numbers are recorded so
' TransactionSet_Exists skips it on a later import.
Option Explicit On
Option Strict On
Option Infer Off

Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.EDI.EDIExtensions
Imports ADODB
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.EDI
    ''' <summary>
    ''' Specialises the customer order import for NCR files. Work enters through the ProcessMailBox
    ''' and ProcessFile overrides, and the acknowledgement override is called from ProcessFile.
    ''' </summary>
    Public Class CustOrders_NCR : Inherits CustOrders

        ''' <summary>
        ''' Order-level values read from the BEG segment and the header segments after it. Detail
        ''' starts as an empty list, so Header_Fill can AddRange into it without a null check.
        ''' LineRef keeps the segment count at which the BEG was read.
        ''' </summary>
        Private Class OrderHeader
            Public Property GUIDOrder As String
            Public Property GUIDCustomer As String
            Public Property OrderPurpose As String
            Public Property OrderID As String
            Public Property OrderDate As String
            Public Property OrderType As String
            Public Property InternalVendorID As String
            Public Property BuyerName As String
            Public Property ShipToLocationID As String
            Public Property LineItems As String
            Public Property LineRef As Integer
            Private m_Detail As New ArrayList
            Public Property Detail() As ArrayList
                Get
                    Return m_Detail
                End Get
                Set(ByVal Value As ArrayList)
                    m_Detail = New ArrayList
                    m_Detail = Value
                End Set
            End Property
            Public Sub New()
            End Sub
        End Class
        ''' <summary>
        ''' One PO1 line item. Destination stays Nothing until Details_Fill assigns the list of N1
        ''' destinations, so code that reads it must run after Details_Fill. ProductQualifiers is
        ''' the lookup the product finder searches with.
        ''' </summary>
        Private Class OrderDetail
            Public Property GUIDDetail As String
            Public Property LineNumber As String
            Public Property Quantity As String
            Public Property UnitMeasure As String
            Public Property UnitPrice As String
            Public Property UPCProductID As String
            Public Property OurProductID As String
            Public Property TheirProductID As String
            Public Property ProductQualifiers As Hashtable
            Public Property LineRef As Integer
            Private m_Destination As ArrayList
            Public Property Destination() As ArrayList
                Get
                    Return m_Destination
                End Get
                Set(ByVal Value As ArrayList)
                    m_Destination = New ArrayList
                    m_Destination = Value
                End Set
            End Property
            Public Sub New()
            End Sub
        End Class

        ''' <summary>
        ''' Adds the NCR header values: buyer party from N1*BY, tax ID from TAX, comments from N9*ZZ
        ''' plus MSG lines, and the AMT total.
        ''' </summary>
        Private Class OrderHeaderNCR : Inherits OrderHeader
            Public Property BuyingParty As String
            Public Property BuyingPartyID As String
            Public Property BuyerTaxID As String
            Public Property OrderComments As String
            Public Property OrderAmount As String
            Public Sub New()
            End Sub
        End Class
        ''' <summary>
        ''' Adds no members of its own. Orders_Write and the writers cast the Detail items to this
        ''' type.
        ''' </summary>
        Private Class OrderDetailNCR : Inherits OrderDetail

            Public Sub New()
            End Sub
        End Class
        ''' <summary>
        ''' One ship-to destination under a PO1, filled from N1 and the N3, N4, REF, PER, SCH and
        ''' TD5 segments after it. Info collects keyed values that OrderHeader_Write later pulls out
        ''' with EDIKeyedItem. Quantity, LocationID and the GUID fields come from the base
        ''' destination type.
        ''' </summary>
        Private Class OrderDestinationNCR : Inherits CustOrders.OrderDestination

            Public Property Name As String
            Public Property ID As String
            Public Property Address1 As String
            Public Property Address2 As String
            Public Property Address3 As String
            Public Property Address4 As String
            Public Property City As String
            Public Property State As String
            Public Property Zip As String
            Public Property Country As String
            Public Property Info As String
            Public Property Unit As String
            Public Property ShipDate As String
            Public Property ShipVia As String
            Public Property Carrier As String
            Public Property ContactName As String
            Public Property ContactType As String
            Public Property ContactPhoneNumber As String

            Public Sub New()
            End Sub
        End Class

        ''' <summary>
        ''' Written as EnteredBy on the sales orders and as CreatedBy on products that the import
        ''' adds.
        ''' </summary>
        Private Const USER_ID_EDI As String = "EDI"
        Private Const MSG_ORDER_ERROR As String = "Order:{0} Line:{1}"
        Private Const MSG_PRODUCT_ERROR As String = "Order:{0} Line:{1} ProductID:{2}"

        ''' <summary>
        ''' Both values are reloaded at the start of every ProcessFile call from the
        ''' EDIOrderWarehouse transaction option. Every product and warehouse lookup in the write
        ''' path reads them, so they must be set before Orders_Write runs.
        ''' </summary>
        Private EDIOrderWarehouse As String = ""    'cache of EDI order warehouse GUID
        Private EDIOrderWarehouseName As String = "" 'cache of EDI order warehouse name

        Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
            MyBase.New(User, EDIShared)
        End Sub

        ''' <summary>
        ''' Returns False when the base check fails, when the box format isn't NCR, or when the
        ''' mailbox directory is missing. Otherwise it returns True after each matching file has
        ''' been tried, whatever the result for each file.
        ''' </summary>
        Public Overrides Function ProcessMailBox(ByVal Totals As Summary) As Boolean

            Dim FileName As String

            If MyBase.ProcessMailBox(Totals) = False Then
                Return False
            End If

            If Totals.Box.FileFormat <> "NCR" Then Return False

            With m_Totals.Box
                If IO.Directory.Exists(.MailBoxPath) Then
                    ' Dir with a pattern starts the enumeration. The parameterless Dir() at the
                    ' end of the loop returns the next match, and an empty string ends the loop.
                    FileName = Dir(.FullPath(False))

                    Do While FileName <> ""
                        ' A fresh Summary for each file keeps the box and flags but starts new
                        ' counters. ProcessFile reads those counters to decide whether to move the
                        ' file to history.
                        m_Totals = New Summary(m_Totals.Box, FileName, m_Totals.SummaryOf, m_Totals.WriteToDatabase)
                        Dim FullName As String = m_Totals.FullPath
                        ' A file that does not look like an 850 from this partner stays in the
                        ' mailbox and gets no log entry.
                        If IsValidNCRX12850File(FullName, m_Totals.Box.PartnerID) Then
                            RaiseFoundEvent()
                            ' ProcessFile moves a file it has written to History itself.
                            ProcessFile(FullName)
                        End If
                        FileName = Dir()
                    Loop
                    Return True
                Else
                    RaiseLogEvent("Could not find directory: " & .MailBoxPath & ".", Log.EntryType.WarningNote)
                    RaiseLogEvent("failure", Log.EntryType.WarningNote)
                    Return False
                End If
            End With
        End Function

        ''' <summary>
        ''' Returns True only when at least one new transaction set was counted and no error was
        ''' recorded. In that case, and when WriteToDatabase is on, the file is moved to history.
        ''' With WriteToDatabase off, the same loop only validates: it counts sets and lines and
        ''' logs product problems without writing anything.
        ''' </summary>
        Public Overrides Function ProcessFile(ByVal FullName As String, Optional ByVal Totals As Summary = Nothing) As Boolean
            MyBase.ProcessFile(FullName, Totals)

            'Prepare
            Dim HDRFields() As String = Nothing
            Dim LineCount As Integer = 0
            Dim GroupControlNumber As String = ""
            Dim TransactionSetControlNumber As String = ""
            Dim ImplementationConventionReference As String = ""
            Dim OrderNumber As Integer = 0
            Dim OrderCount As Integer = 0
            Dim CurrentOrderNumber As String = ""
            Dim LineNumber As String = ""
            Dim ProductID As String = ""
            Dim PurchaseOrder As String = ""

            ' Without a warehouse no product can be checked or stocked, so the file is rejected
            ' before it is opened.
            EDIOrderWarehouse = m_Transaction("EDIOrderWarehouse")
            If EDIOrderWarehouse.IsEmpty Then
                RaiseLogEvent("EDIOrderWarehouse Transaction Option must be set before processing Customer Order transactions.", Log.EntryType.ErrorNote)
                RaiseLogEvent("failure", Log.EntryType.InformationNote)
                Return False
            End If
            EDIOrderWarehouseName = WarehouseName(EDIOrderWarehouse)

            'Verify Customer
            Dim GUIDCustomer As String = ""
            Dim CustomerIDFilter As String = ""
            ' Zero matching customers stop the file. More than one only logs which account will be
            ' used, and processing continues.
            Dim CustomerCount As Integer = Partners_CountOf(GUIDCustomer, CustomerIDFilter)
            Select Case CustomerCount
                Case 0
                    RaiseLogEvent("Unable to find a Customer record for partner " & m_Partner.PartnerID.QuotedText("""", False, False), Log.EntryType.ErrorNote)
                    RaiseLogEvent("failure", Log.EntryType.InformationNote)
                    Return False
                Case Is > 1
                    Dim sMsg As String = "There are {0} customer accounts on file for this trading partner.  Account {1} will be used."
                    RaiseLogEvent(sMsg.FormatWith(CustomerCount, GUIDCustomer.QuotedText("""", False, False)), Log.EntryType.InformationNote)
            End Select

            'Open file and process it
            Dim objX12 As New X12(m_Transaction.OurAppCode, m_Transaction.PartnerAppCode, InterchangeControlVersion.Version_4010)
            ' OpenForReading runs before the Try, so an exception from it is not handled by the
            ' Catch below.
            objX12.OpenForReading(FullName, m_Totals.TotalLines)
            Try
                'Check file
                If Not objX12.SenderID.Trim.IsEqual(m_Totals.Box.PartnerID, True) Then
                    RaiseLogEvent("Incorrect Partner encountered.", Log.EntryType.ErrorNote)
                    objX12.CloseX12File()
                    Return False
                End If
                If Not objX12.InterchangeControlVersion.Trim.IsEqual(InterchangeControlVersion.Version_3070, True) Then
                    RaiseLogEvent("Incorrect Interchange version found.", Log.EntryType.ErrorNote)
                    objX12.CloseX12File()
                    Return False
                End If

                'Write the control numbers that have been imported for this file
                If m_Totals.WriteToDatabase Then
                    If WriteEDIOrderFunctionalAcknowledgements(FullName) = False Then
                        RaiseLogEvent("Error writing Functional Acknowledgements.", Log.EntryType.ErrorNote)
                        objX12.CloseX12File()
                        Return False
                    End If
                End If

                'Read until EOF
                Do While objX12.GetNextLine(HDRFields)
                    LineCount += 1
                    ' Item 0 is the segment ID, and the following items are its elements in order.
                    Select Case HDRFields.Item(0)
                        Case "GS"
                            ' GS06 is the group control number. It applies to every ST until the
                            ' next GS.
                            GroupControlNumber = HDRFields.Item(6)
                        Case "ST"
                            'Is it our transaction?
                            If HDRFields.Item(1) = m_Transaction.TransactionID Then 'Only process our transactions
                                TransactionSetControlNumber = HDRFields.Item(2) 'Transaction Set Control Number
                                ImplementationConventionReference = HDRFields.Item(3)

                                'Was the control number already processed?
                                If TransactionSet_Exists(objX12.InterchangeControlNumber, GroupControlNumber, TransactionSetControlNumber) Then
                                    RaiseLogEvent(("Skipping transaction because it has already been imported.  " &
                                                   "Interchange Control Number: {0}, Group Control Number: {1}, Transaction Set Control Number: {2}").FormatWith(
                                                   objX12.InterchangeControlNumber, GroupControlNumber, TransactionSetControlNumber), Log.EntryType.WarningNote)
                                    Do While objX12.GetNextLine(HDRFields)
                                        LineCount += 1
                                        If HDRFields.Item(0).IsIn("SE", "GE", "IEA") Then
                                            Exit Do
                                        End If
                                    Loop
                                Else
                                    ' ItemCount counts new transaction sets. It must be above zero
                                    ' for the file to count as a success.
                                    m_Totals.ItemCount += 1
                                End If
                            End If
                        Case "BEG"
                            ' BEG03 is the purchase order number used in later log messages.
                            PurchaseOrder = HDRFields.Item(3)
                            OrderCount += 1 'Count of Orders
                            OrderNumber += 1 'Count of Combined Orders
                            If m_Totals.WriteToDatabase Then
                                'Read header information
                                Dim objHeader As OrderHeaderNCR = Header_Fill(objX12, HDRFields, LineCount)
                                ' Control numbers are recorded only after Orders_Write returns
                                ' True, so a set whose order was not written is not marked as
                                ' imported. A failure stops the segment loop.
                                If Orders_Write(objHeader) Then
                                    'Mark the control numbers
                                    TransactionSet_Create(objX12.InterchangeControlNumber, CInt2(GroupControlNumber), TransactionSetControlNumber,
                                                          m_Transaction.TransactionID, ImplementationConventionReference)
                                Else
                                    RaiseLogEvent("Failed while writing order {0}.".FormatWith(
                                                  PurchaseOrder.QuotedText("""", False, False)), Log.EntryType.ErrorNote)
                                    Exit Do
                                End If
                            End If
                        ' When WriteToDatabase is on, Header_Fill has already consumed the PO1
                        ' lines of each order, so this branch does its checking mainly in the
                        ' validation pass.
                        Case "PO1"
                            m_Totals.LineCount += 1
                            LineNumber = HDRFields.Item(1)
                            ProductID = HDRFields.Item(7)
                            If ProductID.IsEmpty Then
                                Dim sMsg As String = "Order:{0} Line:{1} - Product identifier missing"
                                RaiseLogEvent(sMsg.FormatWith(PurchaseOrder, LineNumber), Log.EntryType.WarningNote)
                            Else
                                ' ExtractProductQualifiers builds the lookup from the PO1
                                ' elements. Only a single match that is stocked in the cached
                                ' warehouse passes without a log entry.
                                Dim rsProduct As Recordset = m_ProductFinder.GetProductRS(ExtractProductQualifiers(HDRFields))
                                If Not rsProduct.HasRecords(False, False) Then
                                    Dim sMsg As String = "Order:{0} Line:{1} ProductID:{2} - Product identifier not found"
                                    RaiseLogEvent(sMsg.FormatWith(PurchaseOrder, LineNumber, ProductID), Log.EntryType.WarningNote)
                                ElseIf rsProduct.RecordCount > 1 Then
                                    Dim sMsg As String = "Order:{0} Line:{1} ProductID:{2} - Product identifier matches more than one product"
                                    RaiseLogEvent(sMsg.FormatWith(PurchaseOrder, LineNumber, ProductID), Log.EntryType.ErrorNote)
                                ElseIf m_ProductWarehouseFinder.Exists(rsProduct.Fields("GUIDProduct").AsGUIDString, EDIOrderWarehouse) = False Then
                                    Dim sMsg As String = "Order:{0} Line:{1} ProductID:{2} - Product not stocked in selected warehouse"
                                    RaiseLogEvent(sMsg.FormatWith(PurchaseOrder, LineNumber, ProductID), Log.EntryType.ErrorNote)
                                End If
                                ResetRS(rsProduct)
                            End If
                        Case Else
                            ' Known and unknown segments are both ignored here. The list only
                            ' names the segments expected in these files.
                            If HDRFields.Item(0).IsIn("", "TAX", "MSG", "PER", "N1", "N3", "N4", "N9", "REF", "SCH", "TD5", "CTT", "AMT", "SE", "GE", "IEA") Then
                                'Do nothing for these lines
                            Else
                                'Unknown line, just skip to the next line
                            End If
                    End Select
                    m_Totals.LineNumber = LineCount
                    ' An empty information entry after every tenth segment acts as a progress
                    ' tick, for example after segments 10, 20 and 30.
                    If LineCount Mod 10 = 0 Then RaiseLogEvent("", Log.EntryType.InformationNote)
                Loop
                RaiseLogEvent("success", Log.EntryType.InformationNote)

                ' A file whose transaction sets were all imported before has an ItemCount of 0. It
                ' therefore returns False and stays in the mailbox.
                If m_Totals.ItemCount > 0 And m_Totals.ErrorCount = 0 Then
                    'move file to history
                    If m_Totals.WriteToDatabase Then
                        EDIShared.EDIFile_MoveToHistory(FullName, "", "")
                    End If
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' Any exception raised while reading or writing, including those rethrown by the
                ' write helpers, ends the file with a failure result.
                RaiseLogEvent(ex.SimpleStack, Log.EntryType.ErrorNote)
                RaiseLogEvent("failure", Log.EntryType.InformationNote)
                If objX12 IsNot Nothing Then objX12.CloseX12File()
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Builds the header from the BEG in Fields: BEG01 is the purpose, BEG02 the type, BEG03
        ''' the order ID and BEG05 the date. It then reads forward one segment at a time. Each PO1
        ''' goes to Details_Fill, which reads past its own segments and leaves Fields on the one
        ''' that stopped it; fNext skips the next read so that segment is not lost. The loop ends on
        ''' BEG, SE, GE, IEA or end of file, leaving Fields on that segment.
        ''' </summary>
        Private Function Header_Fill(ByVal objX12 As X12, ByRef Fields() As String, ByRef LineCount As Integer) As OrderHeaderNCR
            Dim o As New OrderHeaderNCR
            ' Orders_Write replaces this GUID again before anything is stored.
            o.GUIDOrder = GetGUID()
            o.OrderPurpose = Fields.Item(1)
            o.OrderType = Fields.Item(2)
            o.OrderID = Fields.Item(3)
            o.OrderDate = Fields.Item(5)
            o.LineRef = LineCount
            objX12.GetNextLine(Fields)
            LineCount += 1
            Do Until objX12.EOF
                Dim fNext As Boolean = False
                Select Case Fields.Item(0)
                    Case "TAX"
                        o.BuyerTaxID = Fields.Item(1)
                    Case "N9" 'Reference
                        If Fields.Item(1) = "ZZ" Then
                            ' N9*ZZ sets the comments, and each MSG after it appends a new line.
                            ' For example, N9 with comment Rush followed by MSG Gate 4 gives Rush,
                            ' a line break, then Gate 4. An N9*ZZ that comes after MSG lines
                            ' replaces what they added.
                            o.OrderComments = Fields.Item(3)
                        End If
                    Case "MSG"
                        o.OrderComments &= Environment.NewLine & Fields.Item(1)
                    Case "N1"
                        If Fields.Item(1) = "BY" Then
                            o.BuyingParty = Fields.Item(2)
                            o.BuyingPartyID = Fields.Item(4)
                        End If
                    Case "PER"
                        If Fields.Item(1) = "BD" Then
                            o.BuyerName = Fields.Item(2)
                        End If
                    Case "REF"
                        Select Case Fields.Item(1)
                            Case "IA" 'Internal account Number
                                o.InternalVendorID = Fields.Item(2)
                            Case "ST" 'Store number
                                ' For REF*ST the store number is read from the fourth element, not
                                ' the second.
                                o.ShipToLocationID = Fields.Item(4)
                        End Select
                    Case "PO1" 'ITEM
                        ' Each destination copies OrderComments into its Info when it is created.
                        ' Comment segments that come after this PO1 therefore do not reach its
                        ' destinations.
                        o.Detail.AddRange(Details_Fill(objX12, Fields, LineCount, o))
                        fNext = True
                        'PO1 Line and Destinations are filled by their Fill functions
                    Case "CTT"  'Number of line items
                        o.LineItems = Fields.Item(1)
                    Case "AMT"
                        o.OrderAmount = Fields.Item(2)
                    Case "BEG", "SE", "GE", "IEA"
                        Exit Do
                    Case Else
                        'do nothing
                End Select

                If Not fNext Then
                    objX12.GetNextLine(Fields)
                    LineCount += 1
                End If
            Loop
            Return o
        End Function
        ''' <summary>
        ''' Returns a list holding only this PO1's detail. Fields is left on the PO1, CTT, AMT or SE
        ''' that ended it.
        ''' </summary>
        Private Function Details_Fill(ByVal objX12 As X12, ByRef Fields() As String, ByRef LineCount As Integer, ByRef Header As OrderHeaderNCR) As ArrayList
            ' Reads PO101 as the line number, PO102 as the quantity, PO103 as the unit, PO104 as
            ' the price, PO107 as the buyer's product ID and PO111 as the vendor's product ID.
            Dim o As OrderDetailNCR = New OrderDetailNCR
            Dim colDet As ArrayList = New ArrayList
            Dim colDest As ArrayList = New ArrayList

            o.GUIDDetail = GetGUID()
            o.LineNumber = Fields.Item(1)
            o.Quantity = Fields.Item(2)
            o.UnitMeasure = Fields.Item(3)
            o.UnitPrice = Fields.Item(4)
            o.TheirProductID = Fields.Item(7)
            o.OurProductID = Fields.Item(11)
            o.ProductQualifiers = ExtractProductQualifiers(Fields)
            If o.TheirProductID = "" Then
                Dim sMsg As String = "Order:{0} Line:{1} - Product identifier missing"
                RaiseLogEvent(sMsg.FormatWith(Header.OrderID, LineCount), Log.EntryType.WarningNote)
            End If
            If o.OurProductID = "" Then o.OurProductID = o.TheirProductID 'If product qualifier is missing, copy it from ProductID.
            o.LineRef = LineCount
            objX12.GetNextLine(Fields)
            LineCount += 1
            ' Each N1 starts a destination, and ShipToInfo_Fill reads its segments. Because fNext
            ' skips the read, the segment that stopped ShipToInfo_Fill is examined again on the
            ' next pass. For example, PO1, N1 A, N3, SCH, N1 B, SCH gives two destinations under
            ' one detail.
            Do Until objX12.EOF
                Dim fNext As Boolean = False

                Select Case Fields.Item(0)
                    Case "N1"  'Destination
                        Dim objDest As OrderDestinationNCR = New OrderDestinationNCR
                        objDest.Name = Fields.Item(2)
                        objDest.ID = Fields.Item(4)
                        objDest.Address1 = ""
                        objDest.Address2 = ""
                        objDest.Address3 = ""
                        objDest.Address4 = ""
                        objDest.LineRef = LineCount
                        ' The header comments form the start of Info, and ShipToInfo_Fill appends
                        ' keyed values after them.
                        objDest.Info = Header.OrderComments
                        ShipToInfo_Fill(objX12, Fields, LineCount, objDest)
                        colDest.Add(objDest)
                        ' ShipToInfo_Fill stops on the next N1, PO1, CTT, AMT or SE without
                        ' consuming it. A following N1 starts another destination here.
                        fNext = True
                    Case "PO1", "CTT", "AMT", "SE"
                        'These lines indicate end of details
                        Exit Do
                    Case Else
                        'do nothing
                End Select

                If Not fNext Then
                    objX12.GetNextLine(Fields)
                    LineCount += 1
                End If
            Loop

            ' A PO1 with no N1 after it gets an empty list, so Orders_Write writes no sales order
            ' for that line.
            o.Destination = colDest
            colDet.Add(o)

            Return colDet
        End Function

        ''' <summary>
        ''' Reads only the first 180 characters. After skipping two tilde-terminated segments (ISA
        ''' and GS), the text after the next ST* must begin with 850. The partner check relies on a
        ''' fixed-width ISA: ISA* is 4 characters, 00* is 3, ten spaces and * are 11, 00* is 3, ten
        ''' spaces and * are 11, and a two-character qualifier and * are 3. That puts the sender ID
        ''' at index 35, which is read up to the next *.
        ''' </summary>
        Private Function IsValidNCRX12850File(ByVal FileName As String, ByVal PartnerID As String) As Boolean
            Dim FileText As String = EDIShared.File_ReadCharacters(FileName, 180)
            Return FileText.StartsWithThis("ISA", True) _
                AndAlso FileText.SplitAt("~", False, False, True).RightHalf.SplitAt("~", False, False, True).RightHalf.SplitAt("ST*", False, False, True).RightHalf.StartsWith("850") _
                AndAlso FileText.Substring(35).SplitAt("*", False, False, True).LeftHalf.Trim.IsEqual(PartnerID.Trim, True)
        End Function

        ''' <summary>
        ''' Writes each destination of each detail as its own sales order inside one root
        ''' transaction. It commits only when every write succeeded and ErrorCount is still zero.
        ''' The first failed destination stops both loops, and the transaction is then left to the
        ''' Using block without a commit. With no details or no destinations, fSuccess stays False,
        ''' so nothing is committed and ProcessFile does not record the control numbers.
        ''' </summary>
        Private Function Orders_Write(ByRef Header As OrderHeaderNCR) As Boolean
            Dim fSuccess As Boolean = False
            Try

                Using trn As Transaction = m_Session.Connections.BeginTransaction 'Root transaction.

                    ' Fresh GUIDs are issued here for the header, each detail and each
                    ' destination, so the IDs set during the fill step are never stored.
                    Header.GUIDOrder = GetGUID()
                    For Each objDetail As OrderDetailNCR In Header.Detail 'Write a sales order per destination
                        objDetail.GUIDDetail = GetGUID()
                        For Each objDestination As OrderDestinationNCR In objDetail.Destination
                            Dim objSO As ACCTivate.Documents.SalesOrder = New ACCTivate.Documents.SalesOrder(m_Session)
                            objDestination.GUIDOrderDetail = GetGUID()
                            fSuccess = False
                            If OrderHeader_Write(Header, objDetail, objDestination, objSO) Then
                                If OrderDetails_Write(Header, objDetail, objDestination, objSO.CreateSalesOrderDetail) Then
                                    'Finalize sales order
                                    objSO.Update(False)
                                    ' FirstID keeps the first order number of the run, and LastID
                                    ' moves to each new one. For example, orders 1001, 1002 and
                                    ' 1003 leave FirstID at 1001 and LastID at 1003.
                                    m_Totals.FirstID = m_Totals.FirstID.IfEmpty(objSO.OrderNumber)
                                    m_Totals.LastID = objSO.OrderNumber
                                    ' An error logged by any write step, even one that returned
                                    ' True, makes this destination count as failed and stops the
                                    ' loops.
                                    fSuccess = m_Totals.ErrorCount = 0  'Rollback if there's been an error
                                End If
                            End If
                            If Not fSuccess Then Exit For
                        Next
                        If Not fSuccess Then Exit For
                    Next

                    ' The line count is added whether or not the transaction commits.
                    m_Totals.LineCount += Header.Detail.Count 'ADD OUR LINE AND NOT THE RAW X12 LINE
                    fSuccess = fSuccess And m_Totals.ErrorCount = 0  'Rollback if there's been an error grand scale.
                    If fSuccess Then trn.Commit()   'Commit work.
                End Using

            Catch ex As Exception
                ex.SimpleStack.DebugPrint()
                Throw
            End Try
            Return fSuccess
        End Function

        ''' <summary>
        ''' Fills the sales order header for one destination: customer, sold-to and ship-to
        ''' addresses, contact, references, carrier and the NCR custom columns. Returns False only
        ''' when no customer is linked to the partner. Every other failure is rethrown to
        ''' Orders_Write and then to ProcessFile.
        ''' </summary>
        Private Function OrderHeader_Write(ByRef Header As OrderHeaderNCR, ByRef Detail As OrderDetailNCR, ByRef Destination As OrderDestinationNCR,
                                           ByRef SalesOrder As ACCTivate.Documents.SalesOrder) As Boolean
            Try
                'Verify customer record exists
                Dim rsCustomer As Recordset = Customer_FromGUIDPartner()
                If Not rsCustomer.HasRecords(False, False) Then
                    RaiseLogEvent("Unable to find record for Customer for partner " & m_Partner.PartnerID.QuotedText("""", False, False), Log.EntryType.ErrorNote)
                    Return False
                End If

                'Load data from the X12 file and the Customer record
                Header.GUIDCustomer = String_IfNull(rsCustomer.Fields("GUIDCustomer").Value, "")
                SalesOrder.OriginType = "E"
                SalesOrder.OriginID = m_Partner.PartnerID
                ' CDate throws when the converted BEG05 date cannot be parsed, and ProcessFile's
                ' Catch reports it.
                SalesOrder.OrderDate = CDate(X12.ConvertX12Date(Header.OrderDate))
                SalesOrder.EnteredBy = USER_ID_EDI
                ' Orders written after an error was logged get the error order type (B by default)
                ' instead of the normal one (S by default). Status S later makes
                ' OrderDetails_Write schedule the quantity.
                If m_Totals.ErrorCount > 0 Then
                    SalesOrder.OrderStatus = m_Transaction.OrderTypeWhenError.IfEmpty("B")
                Else
                    SalesOrder.OrderStatus = m_Transaction.OrderType.IfEmpty("S")
                End If
                SalesOrder.RequestedShipDate = X12.ConvertX12Date(Destination.ShipDate)
                SalesOrder.GUIDCustomer = String_IfNull(rsCustomer.Fields("GUIDCustomer").Value, "")
                SalesOrder.GUIDBranch = String_IfNull(rsCustomer.Fields("GUIDBranch").Value, "")
                SalesOrder.GUIDCustomerType = String_IfNull(rsCustomer.Fields("GUIDCustomerType").Value, "")

                'Sold To Info from the Customer record
                SalesOrder.SoldToOverride = True
                SalesOrder.SoldToName = String_IfNull(rsCustomer.Fields("Name").Value, "")
                SalesOrder.SoldToAddress1 = String_IfNull(rsCustomer.Fields("Address").Value, "")
                SalesOrder.SoldToAddress2 = String_IfNull(rsCustomer.Fields("Address2").Value, "")
                SalesOrder.SoldToAddress3 = String_IfNull(rsCustomer.Fields("Address3").Value, "")
                SalesOrder.SoldToAddress4 = String_IfNull(rsCustomer.Fields("Address4").Value, "")
                SalesOrder.SoldToCity = String_IfNull(rsCustomer.Fields("City").Value, "")
                SalesOrder.SoldToState = String_IfNull(rsCustomer.Fields("State").Value, "")
                SalesOrder.SoldToZip = String_IfNull(rsCustomer.Fields("Zip").Value, "")
                SalesOrder.SoldToCountry = String_IfNull(rsCustomer.Fields("Country").Value, "")

                'Ship To Info
                SalesOrder.ShipToOverride = True    'Grid will borrow from ShipTo table according to GUIDLocation
                ' The customer's first ship-to location, ordered by LocationID, becomes
                ' GUIDLocation. If the customer has none, GUIDLocation is left unset.
                Dim sSQL As String = "SELECT GUIDLocation FROM tbCustomerShip WHERE GUIDCustomer=" &
                    String_IfNull(rsCustomer.Fields("GUIDCustomer").Value, "").DBQuote(False) & " ORDER BY LocationID"
                Dim rsLoc As New Recordset With {.CursorType = CursorTypeEnum.adOpenStatic, .LockType = LockTypeEnum.adLockOptimistic, .CursorLocation = CursorLocationEnum.adUseClient}
                With rsLoc
                    .Open(sSQL, m_Session.Connections.ConnectionADODB, Options:=CommandTypeEnum.adCmdText)
                    If .HasRecords(False, False) Then
                        SalesOrder.GUIDLocation = String_IfNull(.Fields("GUIDLocation").Value, "")
                    End If
                End With
                ResetRS(rsLoc)

                'Contact from the destination
                SalesOrder.ShipToAttention = Destination.ContactName.VBLeft(20)
                SalesOrder.ContactName = Destination.ContactName.VBLeft(50)
                Destination.ContactType = If(Destination.ContactType, "")
                Destination.ContactPhoneNumber = If(Destination.ContactPhoneNumber, "")
                ' Type and phone are joined with a space. If the result is over 50 characters,
                ' only the phone is kept; for example, a 45-character type plus a 10-digit phone
                ' gives 56, so just the phone is used.
                Dim sContact As String = (Destination.ContactType & " " & Destination.ContactPhoneNumber).Trim
                If sContact.Length > 50 Then sContact = Trim(Destination.ContactPhoneNumber)
                SalesOrder.ContactPhoneNumber = sContact.VBLeft(50)

                'Ship to address
                Dim colAddress As New List(Of String)
                If Destination.Name <> "" Then colAddress.Add(Destination.Name)
                If Destination.Address1 <> "" Then colAddress.Add(Destination.Address1)
                If Destination.Address2 <> "" Then colAddress.Add(Destination.Address2)
                If Destination.Address3 <> "" Then colAddress.Add(Destination.Address3)
                If Destination.Address4 <> "" Then colAddress.Add(Destination.Address4)
                Do While colAddress.Count < 5 : colAddress.Add("") : Loop
                ' With VELVATRA the name goes to ShipToDescription (30 characters) and four address
                ' lines follow. Otherwise the name takes ShipToAddress1, and the fifth line goes
                ' to Reference2 (20 characters) and to _HFPU when that column exists.
                If Common.GetFinancialBackend = Common.FinancialBackend.VELVATRA Then
                    'Velvatra uses wider fields
                    SalesOrder.ShipToDescription = colAddress(0).VBLeft(30) 'Name
                    SalesOrder.ShipToAddress1 = colAddress(1).VBLeft(41)
                    SalesOrder.ShipToAddress2 = colAddress(2).VBLeft(41)
                    SalesOrder.ShipToAddress3 = colAddress(3).VBLeft(41)
                    SalesOrder.ShipToAddress4 = colAddress(4).VBLeft(41)
                Else
                    SalesOrder.ShipToAddress1 = colAddress(0).VBLeft(41)
                    SalesOrder.ShipToAddress2 = colAddress(1).VBLeft(41)
                    SalesOrder.ShipToAddress3 = colAddress(2).VBLeft(41)
                    SalesOrder.ShipToAddress4 = colAddress(3).VBLeft(41)
                    SalesOrder.Reference2 = colAddress(4).VBLeft(20)
                    If SalesOrder.DataRow.Table.Columns.Contains("_HFPU") Then
                        SalesOrder.DataRow.Item("_HFPU") = colAddress(4)
                    End If
                End If
                SalesOrder.ShipToCity = Destination.City
                SalesOrder.ShipToState = Destination.State
                SalesOrder.ShipToZip = Destination.Zip
                SalesOrder.ShipToCountry = Destination.Country

                'Other stuff
                SalesOrder.PONumber = Header.OrderID
                ' Reference takes the value stored under the PH: key in Info, for example the
                ' value from REF*PH, cut to 20 characters.
                SalesOrder.Reference = Destination.Info.EDIKeyedItem("PH:").VBLeft(20)
                SalesOrder.GUIDSalesperson = String_IfNull(rsCustomer.Fields("GUIDSalesperson").Value, "")
                SalesOrder.GUIDTerms = String_IfNull(rsCustomer.Fields("GUIDTerms").Value, "")
                ' Special instructions receive the whole Info text: the header comments plus every
                ' keyed value added for this destination.
                SalesOrder.SpecialInstructions = Destination.Info
                SalesOrder.ShipVia = Destination.ShipVia

                ResetRS(rsCustomer)

                'Use a list to map carrier code to Carrier name as seen in the ship via grid drop down.
                Select Case Destination.Carrier
                    Case "AIRB", "SKCR"
                        SalesOrder.Carrier = "DHL"
                    Case "FDE"
                        SalesOrder.Carrier = "FedEx"
                    Case "UPSN"
                        SalesOrder.Carrier = "UPS"
                    Case "USPS"
                        SalesOrder.Carrier = "USPS"
                    Case Else : SalesOrder.Carrier = Destination.Carrier
                End Select

                'NCR custom fields
                For Each ncrx As String In New String() {"CO", "VR", "PH", "IL", "EI", "MR", "SI", "DC", "CF", "NT"}
                    Dim FieldName As String = "_" & ncrx
                    If SalesOrder.DataRow.Table.Columns.Contains(FieldName) Then
                        SalesOrder.DataRow.Item(FieldName) = Destination.Info.EDIKeyedItem(ncrx & ":")
                    End If
                Next

                'Add the EDI order record, so current EDI process will pick it up.
                If SalesOrder.SalesOrderDetails.Count = 0 Then
                    Dim rsOrdersEx As New Recordset With {.CursorType = CursorTypeEnum.adOpenStatic, .LockType = LockTypeEnum.adLockOptimistic, .CursorLocation = CursorLocationEnum.adUseClient}
                    With rsOrdersEx
                        .Open("SELECT * FROM tbEDIOrdersEx WHERE 1=0", m_Session.Connections.ConnectionADODB)
                        .AddNew()
                        .Fields("GUIDOrder").Value = SalesOrder.GUIDOrder
                        .Fields("GUIDPartner").Value = m_Partner.GUIDPartnerAsString
                        .Fields("PONumber").Value = Header.OrderID
                        .Fields("PODate").Value = X12.ConvertX12Date(Header.OrderDate)
                        .Fields("BuyerName").Value = Header.BuyerName
                        .Fields("RequestedShipDate").Value = SalesOrder.RequestedShipDate
                        .Update()
                    End With
                End If

                Return True
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Fills the single detail line of a destination's sales order. A True result from the
        ''' product check means the product was found or created and has a warehouse record; the
        ''' line is then written as a product line with data from the product record. A False result
        ''' gives a non-inventory line carrying the buyer's ID, or the text Missing when that ID is
        ''' empty. A row in tbEDIOrderDetailEx keeps the EDI values for the line.
        ''' </summary>
        Private Function OrderDetails_Write(ByRef Header As OrderHeaderNCR, ByRef Detail As OrderDetailNCR, ByRef Destination As OrderDestinationNCR,
                                             ByRef SalesOrderDetail As ACCTivate.Documents.SalesOrderDetail) As Boolean
            Try
                ' Details_Fill copies the buyer's ID into OurProductID when it is empty, so this
                ' fallback applies only when both IDs were empty.
                If Detail.OurProductID = "" Then Detail.OurProductID = m_Transaction.NewProductID

                Dim rsProduct As Recordset = Nothing
                Dim rsWarehouse As Recordset = Nothing
                Dim fNonInventory As Boolean = ProductAndWarehouse_Check(Header, Detail, rsProduct, rsWarehouse)

                Destination.GUIDSalesOrderDetail = SalesOrderDetail.GUIDOrderDetail
                ' Each sales order holds one line, so its line number is always 1. The EDI line
                ' number goes to tbEDIOrderDetailEx instead.
                SalesOrderDetail.LineNumber = 1

                If fNonInventory Then
                    SalesOrderDetail.LineType = "P" 'Product
                    SalesOrderDetail.GUIDProduct = String_IfNull(rsProduct.Fields("GUIDProduct").Value, "")
                    SalesOrderDetail.ProductID = String_IfNull(rsProduct.Fields("ProductID").Value, "")
                    SalesOrderDetail.Description = String_IfNull(rsProduct.Fields("Description").Value, "")
                    SalesOrderDetail.GUIDWarehouse = EDIOrderWarehouse
                    SalesOrderDetail.GUIDProductClass = String_IfNull(rsProduct.Fields("GUIDProductClass").Value, "")
                    SalesOrderDetail.Length = ToNullableDecimal(rsProduct.Fields("Length").Value)
                    SalesOrderDetail.Weight = ToNullableDecimal(rsProduct.Fields("Weight").Value)
                    SalesOrderDetail.InventoryControlType = String_IfNull(rsProduct.Fields("InventoryControlType").Value, "")
                    SalesOrderDetail.SalesCategory = String_IfNull(rsProduct.Fields("SalesCategory").Value, "")
                Else
                    SalesOrderDetail.LineType = "N" 'Non-Inventory
                    SalesOrderDetail.ProductID = Detail.TheirProductID.IfEmpty("Missing")
                End If

                SalesOrderDetail.DisplayUnit = Destination.Unit
                ' The quantity comes from the destination's SCH segment, so each destination
                ' orders its own share. CDec throws on an empty or non-numeric value.
                SalesOrderDetail.DisplayQtyOrdered = CDec(Destination.Quantity)
                SalesOrderDetail.PriceCode = "-" 'Contract
                SalesOrderDetail.PriceUnit = Detail.UnitMeasure
                SalesOrderDetail.PriceUnitFactor = 1D
                SalesOrderDetail.PriceUnitFactorType = "S"
                SalesOrderDetail.Price = CDec(Detail.UnitPrice)

                ' With the factor set to 1 above, QtyInvoiced equals QtyScheduled; for example, 12
                ' ordered gives 12 scheduled and 12 / 1 = 12 invoiced.
                If SalesOrderDetail.SalesOrder.OrderStatus = "S" Then 'Scheduled
                    SalesOrderDetail.QtyScheduled = SalesOrderDetail.QtyOrdered
                    Dim Factor As Decimal = CDec2(SalesOrderDetail.PriceUnitFactor, 0D)
                    If Factor <> 0D Then
                        SalesOrderDetail.QtyInvoiced = DefaultIfNull(Of Decimal)(SalesOrderDetail.QtyScheduled, 0D) / Factor
                    Else
                        SalesOrderDetail.QtyInvoiced = 0D
                    End If
                End If

                'Write EDI fields as well
                Dim rsOrderDetailEx As New Recordset With {.CursorType = CursorTypeEnum.adOpenStatic, .LockType = LockTypeEnum.adLockOptimistic, .CursorLocation = CursorLocationEnum.adUseClient}
                With rsOrderDetailEx
                    .Open("SELECT * FROM tbEDIOrderDetailEx WHERE 1=0", m_Session.Connections.ConnectionADODB)
                    .AddNew()
                    .Fields("GUIDOrderDetail").Value = SalesOrderDetail.GUIDOrderDetail
                    .Fields("LineNumber").Value = Detail.LineNumber
                    .Fields("QtyOrdered").Value = CDec(Destination.Quantity)
                    .Fields("Unit").Value = Destination.Unit
                    .Fields("Price").Value = CDec(Detail.UnitPrice)
                    .Fields("BuyerProductID").Value = Detail.TheirProductID  'Their product ID
                    .Fields("VendorProductID").Value = Detail.OurProductID    'Our product ID (changes to new ID if new item is added)
                    .Update()
                End With

                'Release
                ResetRS(rsOrderDetailEx)
                ResetRS(rsProduct)
                ResetRS(rsWarehouse)

                Return True
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' DBNull and Nothing both become an empty Decimal?, so a missing product length or weight
        ''' stays blank instead of zero.
        ''' </summary>
        Private Shared Function ToNullableDecimal(ByVal Value As Object) As Decimal?
            If IsDBNull(Value) OrElse Value Is Nothing Then
                Return Nothing
            Else
                Return CDec(Value)
            End If
        End Function

        ''' <summary>
        ''' Returns the customer linked to the partner, together with its branch, default references
        ''' and terms. The caller tests HasRecords, because an empty recordset is returned rather
        ''' than Nothing. The WHERE on t2 means a customer without a tbCustomerInfo row is never
        ''' returned.
        ''' </summary>
        Private Function Customer_FromGUIDPartner() As Recordset
            Try
                Dim sSQL As String = "SELECT t1.*,t2.DefaultReference,t2.DefaultReference2,t2.GUIDBranch" _
                    & ",t3.TermsCode,[TermsDescription]=t3.Description" _
                    & " FROM tbCustomer t1" _
                    & " LEFT OUTER JOIN tbCustomerInfo t2 ON t1.GUIDCustomer=t2.GUIDCustomer" _
                    & " LEFT OUTER JOIN tbTermsCode t3 ON t1.GUIDTerms=t3.GUIDTerms" _
                    & " WHERE t2.GUIDPartner=" & m_Partner.GUIDPartnerAsString.DBQuote(False)
                Dim rsCustomer As New Recordset With {.CursorType = CursorTypeEnum.adOpenStatic, .LockType = LockTypeEnum.adLockOptimistic, .CursorLocation = CursorLocationEnum.adUseClient}
                rsCustomer.Open(sSQL, m_Session.Connections.ConnectionADODB, Options:=CommandTypeEnum.adCmdText)

                'Return found or empty recordset
                Return rsCustomer
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Creates a tbProduct row for the buyer's product ID using the transaction's new-product
        ''' settings. Returns False with rsProduct still Nothing when the ID is empty or no product
        ''' class is configured. If a product with that ID already exists, it returns False but
        ''' leaves rsProduct open on that row, and ProductAndWarehouse_Check then uses it as the
        ''' match.
        ''' </summary>
        Private Function Product_NewFromDetail(ByRef Detail As OrderDetailNCR, ByRef rsProduct As Recordset) As Boolean
            If Detail.TheirProductID.IsEmpty Then Return False

            If m_Transaction.NewProductClassID.IsEmpty Then
                RaiseLogEvent("tbEDIPartnerTransaction.NewProductClassID must be filled in.", Log.EntryType.ErrorNote)
                Return False
            End If

            Try
                Dim sSQL As String = "SELECT * FROM tbProduct WHERE ProductID={0}".FormatWith(Detail.TheirProductID.DBQuote(True))
                rsProduct = New Recordset With {.CursorType = CursorTypeEnum.adOpenStatic, .LockType = LockTypeEnum.adLockOptimistic, .CursorLocation = CursorLocationEnum.adUseClient}
                With rsProduct
                    .Open(sSQL, m_Session.Connections.ConnectionADODB, Options:=CommandTypeEnum.adCmdText)

                    If rsProduct.HasRecords(False, False) Then Return False 'Product already exists, cannot recreate it.

                    .AddNew()
                    .Fields("GUIDProduct").Value = GetGUID()
                    .Fields("ProductID").Value = Detail.TheirProductID
                    .Fields("Unit").Value = Detail.UnitMeasure
                    .Fields("GUIDProductClass").Value = m_Transaction.NewProductClassID
                    .Fields("CostMethod").Value = m_Transaction.NewProductCostMethod
                    .Fields("ProductType").Value = m_Transaction.NewProductType
                    .Fields("InventoryControlType").Value = m_Transaction.NewProductControlType
                    .Fields("Status").Value = 1
                    .Fields("Description").Value = m_Transaction.NewProductDescription
                    .Fields("MaintainInventoryType").Value = 1
                    .Fields("CreatedBy").Value = USER_ID_EDI
                    .Update()
                End With

                Return True
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Finds the line's product and makes sure it has a warehouse record for the cached EDI
        ''' warehouse, creating either one when it is missing. True means rsProduct holds one
        ''' product with a warehouse record. False means the line is written as non-inventory.
        ''' </summary>
        Private Function ProductAndWarehouse_Check(ByRef Header As OrderHeaderNCR, ByRef Detail As OrderDetailNCR,
                                                   ByRef rsProduct As Recordset, ByRef rsProductWarehouse As Recordset) _
                                                   As Boolean
            Try
                Dim GUIDProduct As String = ""
                rsProductWarehouse = New Recordset With {.CursorType = CursorTypeEnum.adOpenStatic, .LockType = LockTypeEnum.adLockOptimistic}

                rsProduct = m_ProductFinder.GetProductRS(Detail.ProductQualifiers)
                ' A new product is tried only when the finder returns Nothing.
                If rsProduct Is Nothing Then
                    If Product_NewFromDetail(Detail, rsProduct) Then
                        'Inform
                        Dim sMsg As String = "Order:{0} Line:{1} ProductID:{2} - Product added"
                        RaiseLogEvent(sMsg.FormatWith(Header.OrderID, Detail.LineNumber, Detail.TheirProductID), Log.EntryType.InformationNote)
                        GUIDProduct = String_IfNull(rsProduct.Fields("GUIDProduct").Value, "")

                        If EDIOrderWarehouse.IsEmpty Then
                            RaiseLogEvent("OrderWarehouse is not set.", Log.EntryType.ErrorNote)
                            Return False
                        End If

                        'Create warehouse record
                        rsProductWarehouse = ProductWarehouse_CreateNew(GUIDProduct, EDIOrderWarehouse)
                        sMsg = "Order:{0} Line:{1} ProductID:{2} Warehouse:" & EDIOrderWarehouseName & " - Product warehouse added"
                        RaiseLogEvent(sMsg.FormatWith(Header.OrderID, Detail.LineNumber, Detail.TheirProductID), Log.EntryType.InformationNote)
                        ' A newly added product returns here together with its new warehouse
                        ' record.
                        Return True
                    End If
                    If rsProduct Is Nothing Then Return False
                ElseIf rsProduct.RecordCount > 1 Then
                    'Our product finder already accounts for AliasID, UPC and ProductID searches.  If we're getting multiples that's an error.
                    Dim sMsg As String = "Order:{0} Line:{1} ProductID:{2} - Product identifier matches more than one product"
                    RaiseLogEvent(sMsg.FormatWith(Header.OrderID, Detail.LineNumber, Detail.TheirProductID), Log.EntryType.ErrorNote)
                    Return False
                End If

                'Find warehouse record.
                GUIDProduct = String_IfNull(rsProduct.Fields("GUIDProduct").Value, "")
                rsProductWarehouse = m_ProductWarehouseFinder.Search(GUIDProduct, EDIOrderWarehouse)

                ' A missing warehouse link is created rather than treated as an error, and it is
                ' logged with the cached warehouse name.
                If Not rsProductWarehouse.HasRecords(False, False) Then
                    ResetRS(rsProductWarehouse)
                    'Create warehouse record
                    rsProductWarehouse = ProductWarehouse_CreateNew(GUIDProduct, EDIOrderWarehouse)
                    Dim sMsg As String = "Order:{0} Line:{1} ProductID:{2} Warehouse:" & EDIOrderWarehouseName & " - Product warehouse added"
                    RaiseLogEvent(sMsg.FormatWith(Header.OrderID, Detail.LineNumber, Detail.TheirProductID), Log.EntryType.InformationNote)
                End If

                Return True
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Inserts the link with a server-generated key, filling the ? placeholders in the order
        ''' the parameters are appended. It then reads the row back through the finder so the caller
        ''' gets a recordset.
        ''' </summary>
        Private Function ProductWarehouse_CreateNew(ByVal GUIDProduct As String, ByVal GUIDWarehouse As String) As Recordset
            Dim cmd As New Command
            With cmd
                .ActiveConnection = m_Session.Connections.ConnectionADODB
                .CommandText = "INSERT INTO tbProductWarehouse(GUIDProductWarehouse,GUIDProduct,GUIDWarehouse)VALUES(NEWID(),?,?)"
                .AppendParameter("@GUIDProduct", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, GUIDProduct, Nothing, Nothing)
                .AppendParameter("@GUIDWarehouse", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, GUIDWarehouse, Nothing, Nothing)
                .Execute(Options:=ExecuteOptionEnum.adExecuteNoRecords)
            End With
            Return m_ProductWarehouseFinder.Search(GUIDProduct, GUIDWarehouse)
        End Function

        ''' <summary>
        ''' Reads the segments after an N1 into the destination until the next N1, PO1, CTT, AMT or
        ''' SE, and leaves Fields on that segment for Details_Fill. The first N3 fills Address1 and
        ''' Address2, and any later N3 overwrites Address3 and Address4. Always returns True.
        ''' </summary>
        Private Function ShipToInfo_Fill(ByVal objX12 As X12, ByRef Fields() As String, ByRef LineCount As Integer, ByRef Destination As OrderDestinationNCR) As Boolean
            Dim bAddress As Boolean = True

            objX12.GetNextLine(Fields)
            LineCount += 1
            Do Until objX12.EOF
                Select Case Fields.Item(0)
                    Case "N3"  'Address
                        If bAddress Then
                            Destination.Address1 = Fields.Item(1)
                            Destination.Address2 = Fields.Item(2)
                            bAddress = False
                        Else
                            Destination.Address3 = Fields.Item(1)
                            Destination.Address4 = Fields.Item(2)
                        End If

                    Case "N4"  'City/State/ZIP/Location
                        Destination.City = Fields.Item(1)
                        Destination.State = Fields.Item(2)
                        Destination.Zip = Fields.Item(3)
                        Destination.Country = Fields.Item(4)
                        ' N405 is the location qualifier and N406 the code, stored as key and
                        ' value. For example, qualifier VN with code 123 stores 123 under VN:.
                        Destination.LocationID = Fields.Item(6)
                        'NCR Location Code: (5)=VN into INFO
                        MakeInfo(Destination.Info, Fields.Item(5) & ":", Fields.Item(6))
                    Case "REF"  ' Reference numbers
                        ' Each REF is stored in Info under its qualifier. This is how the PH: key
                        ' and the custom-column keys that OrderHeader_Write reads get there.
                        MakeInfo(Destination.Info, Fields.Item(1) & ":", Fields.Item(2))
                    Case "PER"
                        ' PER*CF gives the contact name. PER*NT gives the contact type, plus the
                        ' phone number when PER03 is TE.
                        Select Case Fields.Item(1)
                            Case "CF" 'Contact function
                                Destination.ContactName = Fields.Item(2)
                            Case "NT"
                                Destination.ContactType = Fields.Item(2)
                                If Fields.Item(3) = "TE" Then Destination.ContactPhoneNumber = Fields.Item(4)
                        End Select

                    Case "SCH"
                        ' SCH01, SCH02 and SCH06 become the destination's order quantity, unit and
                        ' requested ship date.
                        Destination.Quantity = Fields.Item(1)
                        Destination.Unit = Fields.Item(2)
                        Destination.ShipDate = Fields.Item(6)
                    Case "TD5"
                        ' TD503 is the carrier code that OrderHeader_Write maps to a display name.
                        ' TD504 is stored as the ship-via text.
                        Destination.Carrier = Fields.Item(3)
                        Destination.ShipVia = Fields.Item(4)

                    Case "N1", "PO1", "CTT", "AMT", "SE"
                        'These lines indicate end of destinations
                        Exit Do
                    Case Else
                        'do nothing
                End Select

                objX12.GetNextLine(Fields)
                LineCount += 1
            Loop
            Return True

        End Function

        ''' <summary>
        ''' Records one imported transaction set so that TransactionSet_Exists finds it later.
        ''' ProcessFile calls it only after Orders_Write returned True for the order.
        ''' </summary>
        Private Function TransactionSet_Create(ByVal InterchangeControlNumber As Integer, ByVal GroupControlNumber As Integer,
                                               ByVal TransactionSetControlNumber As String,
                                               ByVal TransactionSetIdentifierCode As String,
                                               ByVal ImplementationConventionReference As String) _
                                               As Boolean
            Try
                Const INSERT_STMT As String = "INSERT INTO tbEDITransactionSet(GUIDTransactionSet,InterchangeControlNumber,GroupControlNumber" _
                    & ",TransactionSetControlNumber,TransactionSetIdentifierCode,ImplementationConventionReference)" _
                    & "VALUES(@GUIDTransactionSet,@InterchangeControlNumber,@GroupControlNumber,@TransactionSetControlNumber" _
                    & ",@TransactionSetIdentifierCode,@ImplementationConventionReference)"
                Using cmd As SqlCommand = Common.SQLCommand_CreateWithParameters(INSERT_STMT, New SqlParameter() {New SqlParameter("@GUIDTransactionSet", GetGUID()),
                                                                                 New SqlParameter("@InterchangeControlNumber", InterchangeControlNumber),
                                                                                 New SqlParameter("@GroupControlNumber", GroupControlNumber),
                                                                                 New SqlParameter("@TransactionSetControlNumber", TransactionSetControlNumber),
                                                                                 New SqlParameter("@TransactionSetIdentifierCode", TransactionSetIdentifierCode),
                                                                                 New SqlParameter("@ImplementationConventionReference", ImplementationConventionReference)}, False)
                    ' Runs on the ADO.NET connection, not the ADODB connection used to write the
                    ' orders.
                    cmd.Connection = m_Session.Connections.ConnectionADODotNet
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' True when any stored row has the same interchange, group and set control numbers. A
        ''' Nothing result counts as 0.
        ''' </summary>
        Private Function TransactionSet_Exists(ByVal InterchangeControlNumber As Integer, ByVal GroupControlNumber As String,
                                               ByVal TransactionSetControlNumber As String) _
                                               As Boolean
            Dim sSQL As String = "SELECT COUNT(*) FROM [dbo].[tbEDITransactionSet]" _
                & " WHERE [InterchangeControlNumber]=" & CStr(InterchangeControlNumber).DBQuote(True) _
                & " AND [GroupControlNumber]=" & GroupControlNumber.DBQuote(True) _
                & " AND [TransactionSetControlNumber]=" & TransactionSetControlNumber.DBQuote(True)
            Return Common.DefaultIfNull(Of Integer)(m_Session.Connections.ReturnValue(sSQL, Nothing), 0) > 0
        End Function

        ''' <summary>
        ''' Returns the warehouse as its ID, a dash and its description for log messages; for
        ''' example, MAIN and Main Store give MAIN - Main Store.
        ''' </summary>
        Private Function WarehouseName(ByVal GUIDWarehouse As String) As String
            Const SEARCH_SQL As String = "SELECT [Name]=[WarehouseID] + ' - ' + [Description]" _
                & " FROM [dbo].[tbWarehouse]" _
                & " WHERE [GUIDWarehouse]=@GUIDWarehouse"
            Dim cmd As SqlCommand = Common.SQLCommand_CreateWithParameters(SEARCH_SQL, New SqlParameter() {New SqlParameter("@GUIDWarehouse", GUIDWarehouse)}, False)
            Return CStr2(m_Session.Connections.ReturnValue(cmd, Nothing))
        End Function

        ''' <summary>
        ''' Builds one 997 for the whole input file. It writes an AK1 for each PO group, an AK2 and
        ''' an accepting AK5 for each transaction set of this transaction's type, and a closing AK9
        ''' with the count. The output goes to the 997 transaction's mailbox path with .wrk appended
        ''' and is passed to EDIFile_Cleanup only when at least one set was acknowledged. Always
        ''' returns True, and exceptions propagate to ProcessFile.
        ''' </summary>
        Protected Overrides Function WriteEDIOrderFunctionalAcknowledgements(ByVal FullName As String) As Boolean
            Dim acks As Integer = 0
            Dim lines As Integer = 0

            'Retrieve file destinations and prepare the X12 object
            Dim AckTransaction As EDITransaction = m_Partner.TransactionInfo("997")
            Dim UseParentTransactionID As Boolean = AckTransaction.Option_IsTrue("UseParentTransactionID")
            Dim TempFullName As String = AckTransaction.MailBoxExpanded(m_EDI, m_Partner, m_EDI.PartnerRecord_System, False)
            RaiseLogEvent("Creating acknowledgements in " & TempFullName.QuotedText("""", False, False) & ".", Log.EntryType.InformationNote)

            Dim retObjX12 As New X12(m_Transaction.OurAppCode, m_Transaction.PartnerAppCode, InterchangeControlVersion.Version_3070)
            With retObjX12
                .SenderIIDQualifier = m_Partner.OurIDQualifier
                .SenderID = m_Partner.OurID
                .SenderAppCode = AckTransaction.OurAppCode
                .ReceiverIIDQualifier = m_Partner.PartnerIDQualifier
                .ReceiverID = m_Partner.PartnerID
                .ReceiverAppCode = AckTransaction.PartnerAppCode
                .UsageIndicator = AckTransaction.UsageIndicator
                ' Each acknowledgement takes the partner's next ICN serial number.
                .InterchangeControlNumber = EDIShared.GetNextSerialNumber(m_Session, "ICN", m_Partner.GUIDPartnerAsString)

                .OpenX12File(TempFullName & ".wrk", False, "*", "~")
                .StartGroup("FA")
                .StartTransaction("997")
            End With

            acks = 0
            Dim Fields() As String = Nothing

            ' A second reader is opened on the same file, so this pass does not move ProcessFile's
            ' reader.
            Dim objX12 As X12 = New X12(m_Transaction.OurAppCode, m_Transaction.PartnerAppCode, "")
            objX12.OpenX12File(FullName, True, "*", "~")
            Do While objX12.GetNextLine(Fields)
                lines += 1
                Select Case Fields.Item(0)
                    Case "GS"
                        'Skip Partial 997 Groups (not PO)
                        If Fields(1) <> "PO" Then
                            Do While objX12.GetNextLine(Fields)
                                lines += 1
                                If Fields.Item(0) = "GE" Then
                                    Exit Do
                                End If
                            Loop
                        Else
                            retObjX12.WriteLine("AK1", Fields.Item(1), Fields.Item(6))
                        End If
                    Case "ST"
                        ' Sets of other types are read through to their SE without an AK2, and
                        ' reaching end of file there ends the pass.
                        If Fields.Item(1) = m_Transaction.TransactionID Then 'Only process our transactions
                            acks += 1

                            'Write the Transaction Set Response Header (AK2)
                            retObjX12.WriteLine("AK2", Fields.Item(1), Fields.Item(2))

                            'Zero errors, accept line.  (AK5)
                            retObjX12.WriteLine("AK5", "A")
                        Else
                            'All other transactions must be rejected.  Move on to the next Transaction.
                            Do While objX12.GetNextLine(Fields)
                                lines += 1
                                If Fields.Item(0) = "SE" Then
                                    Exit Do
                                End If
                            Loop
                            'At the end of the file.
                            If objX12.EOF Then Exit Do
                        End If
                End Select
            Loop
            objX12.CloseX12File()

            'Summarize this ack
            Dim sAck As String = CStr2(acks)
            With retObjX12
                'Write the Functional Group Response Trailer (AK9)
                .WriteLine("AK9", "A", sAck, sAck, sAck)
                .EndTransaction()
                .EndGroup()
                .CloseX12File()
            End With

            'If we've created an ack we can archive the file
            If acks > 0 Then
                EDIShared.EDIFile_Cleanup(TempFullName, "", True)
            End If
            Return True

        End Function

    End Class

End Namespace
