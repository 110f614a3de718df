' Imports tab-delimited warehouse shipping advice (EDI 945) files from a partner's mailbox folder
' and turns them into shipment, package, item and shipment-order-detail rows plus sales order
' updates. ProcessMailBox picks the matching files and hands each to ProcessFile, which runs
' CollectOrders to walk the lines through Shipment_ReadLine, Package_ReadLine and Item_ReadLine.
' UpdateStatements_GenerateShipRecords and UpdateStatements_AddOrders then turn the collected rows
' into SQL text, and Import945 runs that text in one transaction. The readers share Shared fields
' holding the shipment being built and the order details loaded for the file, so ProcessFile
' resets them before each file, and a shipment line must come before its package and item lines. A
' "--file:" entry in the statement list names the file renamed to ".inprogress", so it can later
' be moved to history or renamed back.
Imports ACCTivateApp.ACCTivate.EDI.WHShipAdvice
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate.EDI

    Public Class WHShipAdvice_TabDelimited : Inherits WHShipAdvice

        Public Sub New(User As User, EDIShared As EDIShared)
            MyBase.New(User, EDIShared)
        End Sub



#Region " Column Value Objects "

        ''' <summary>
        ''' Values of the first field of each line, which tell CollectOrders whether the line starts
        ''' a shipment, line, package or item record.
        ''' </summary>
        Public NotInheritable Class OrderRowType
            Public Const Shipment As String = "S"
            Public Const Line As String = "L"
            Public Const Package As String = "P"
            Public Const Item As String = "I"
        End Class

        ''' <summary>
        ''' Field positions in a shipment line. They start at 1 because CollectOrders puts a tab in
        ''' front of each line before splitting, so element 0 is always empty. Fields marked always
        ''' blank are never read.
        ''' </summary>
        Private Enum ShipColumn
            RowType = 1
            TranType = 2
            PartnerID = 3
            RptType = 4
            WarehouseShipmentNumber = 5
            SchedShipDate = 6
            OrderNumber = 7
            ShipNumber = 8 'ALWAYS BLANK
            PONumber = 9
            RefJobNumber = 10
            PmtMethod = 11 'ALWAYS BLANK
            ReqDelivery = 12
            ReqShipDate = 13 'ALWAYS BLANK
            TimeShipped = 14 'ALWAYS BLANK
            TransMethod = 15
            CarrierSCAC = 16
            Routing = 17
            BillOfLading = 18
            CarrierReference = 19
            ConsolidationCode = 20 'ALWAYS BLANK
            PalletCount = 21 'ALWAYS BLANK
            NumberOfPieces = 22
            GrossWeight = 23
            GrossWeightUnit = 24
            DepositorName = 25
            OrderDesc = 26
            OrderDate = 27
            ShippingCharge = 28
            ShiptoAddress1 = 29
            ShipToAttn = 30
            ShiptoAddress2 = 31
            ShiptoAddress3 = 32
            ShipToCity = 33
            ShipToState = 34
            ShipToZip = 35
            ShipToCountry = 36
            ''' <summary>
            ''' MIN_NUM_COLUMNS is compared with the split array length, which is one more than the
            ''' field count. A shipment line therefore passes with at least 36 fields (37 elements),
            ''' and the fields from 37 on may be absent.
            ''' </summary>
            MIN_NUM_COLUMNS = 36
            ShipToCodeType = 37 'ALWAYS BLANK
            ShipToCode = 38 'ALWAYS BLANK
            WHName = 39 'ALWAYS BLANK
            WHCodeType = 40 'ALWAYS BLANK
            WHCode = 41 'ALWAYS BLANK
            ''' <summary>
            ''' CarrierService and CarrierBilling are read only when the split array reaches their
            ''' index, so shorter lines still import.
            ''' </summary>
            CarrierService = 42
            CarrierBilling = 43
            ColumnCount = 44
        End Enum

        ''' <summary>
        ''' Line rows carry nothing the importer uses; only their row type is checked.
        ''' </summary>
        Private Enum LineColumn
            RowType = 1
            LineNumber = 2
            ColumnCount
        End Enum

        ''' <summary>
        ''' A package line needs the row type and UCC128 fields: 2 fields give 3 elements, which is
        ''' more than MIN_NUM_COLUMNS.
        ''' </summary>
        Private Enum PkgColumn
            RowType = 1
            UCC128 = 2
            MIN_NUM_COLUMNS = 2
            PackID = 3
            PalletNumber = 4
            ColumnCount
        End Enum

        ''' <summary>
        ''' An item line needs 15 fields, up to Weight; Note is the only trailing field that may be
        ''' missing.
        ''' </summary>
        Private Enum ItemColumn
            RowType = 1
            ContainerUPC = 2
            VendProductID = 3
            ProductUPC = 4
            QtyShipped = 5
            QtyOrdered = 6 'ALWAYS BLANK
            QtyDiff = 7 'ALWAYS BLANK
            UOM = 8
            Price = 9 'ALWAYS BLANK
            StatusCode = 10 'ALWAYS BLANK
            ChangeReason = 11 'ALWAYS BLANK
            LotNumber = 12
            CarrierPackageID = 13
            SerialNumber = 14 'ALWAYS BLANK
            Weight = 15
            MIN_NUM_COLUMNS = 15
            Note = 16 'ALWAYS BLANK
            ColumnCount
        End Enum

#End Region

#Region " Static Variables "

        ''' <summary>
        ''' Shared match key read by the Details_Match predicates. Each caller sets it right before
        ''' FindAll, Find or RemoveAll, so any lookup made in between overwrites it.
        ''' </summary>
        Private Shared m_MatchValue As String = ""
        ''' <summary>
        ''' Order-detail rows loaded for the orders named in the current file, one per
        ''' GUIDOrderDetail. Item lines add shipped quantities and lots to them, and
        ''' UpdateStatements_AddOrders consumes them order by order.
        ''' </summary>
        Private Shared m_Details As List(Of Details945)
        ''' <summary>
        ''' Maps an order GUID, compared without case, to the last shipment read for that order in
        ''' the file. It supplies the shipment date and shipping charge when the sales order is
        ''' updated.
        ''' </summary>
        Private Shared m_OrderShipments As New Dictionary(Of String, tbShipmentDataRow)(StringComparer.InvariantCultureIgnoreCase)
        ''' <summary>
        ''' Set per mailbox from the partner's 945 DebugMode option; when on, the collected details
        ''' and each SQL batch are copied to the clipboard.
        ''' </summary>
        Private Shared m_DebugMode As Boolean = False

        ''' <summary>
        ''' Running totals for the file, reported as the item and line counts of m_Totals when the
        ''' file succeeds.
        ''' </summary>
        Private Shared m_ShipmentCount As Integer = 0
        ''' <summary>
        ''' The shipment being assembled. It stays Nothing until the first shipment line, which is
        ''' how CollectOrders tells whether a previous shipment must be written out first.
        ''' </summary>
        Private Shared m_Shipment As tbShipmentDataRow = Nothing
        Private Shared m_ShipmentOrder As tbShipmentOrderDataRow = Nothing
        Private Shared m_ShipmentPackCount As Integer = 0
        ''' <summary>
        ''' Packages of the current shipment in file order; item lines always add to the last one.
        ''' </summary>
        Private Shared m_ShipmentPack As Collections.ObjectModel.Collection(Of tbShipmentPackDataRow) = Nothing
        Private Shared m_ShipmentItemCount As Integer = 0
        Private Shared m_ShipmentItem As Collections.ObjectModel.Collection(Of tbShipmentItemDataRow) = Nothing
        ''' <summary>
        ''' One row per order detail shipped in the current shipment, summing quantities over item
        ''' lines.
        ''' </summary>
        Private Shared m_ShipmentOrderDetail As Collections.ObjectModel.Collection(Of tbShipmentOrderDetailDataRow) = Nothing
        Private Shared m_Order As tbOrdersDataRow

        Private Shared m_Status_Shipped As String = ""
        Private Shared m_Status_Time As Date = Nothing

#End Region

#Region " Process Mailbox "

        ''' <summary>
        ''' Scans the mailbox folder and processes each file whose first characters hold the 945
        ''' signature followed by this mailbox's partner ID. Returns False when the base checks
        ''' fail, the format is not TAB or the folder is missing; otherwise it returns True,
        ''' whatever happened to the individual files.
        ''' </summary>
        Public Overrides Function ProcessMailBox(Totals As Summary) As Boolean
            If Not MyBase.ProcessMailBox(Totals) Then
                'ProcessMailBox LogEvent tracked in base class.
                Return False
            End If

            If Totals.Box.FileFormat <> "TAB" Then
                'base class changes file format to PARTNERSPECIFIC as needed, but we want the format of this sub-class.
                Return False
            End If

            ' The With target is evaluated once, so .MailBoxPath and .PartnerID keep pointing at
            ' this Box even though m_Totals is replaced per file below; each new Summary is built
            ' from the same Box.
            With m_Totals.Box
                If Not System.IO.Directory.Exists(.MailBoxPath) Then
                    RaiseLogEvent("Could not find directory: " & (.MailBoxPath).QuotedText("""") & ".", Log.EntryType.WarningNote) 'Could be user error, so show it.
                    RaiseLogEvent("failure", Log.EntryType.WarningNote)
                    Return False
                End If

                m_DebugMode = (m_EDI.Partner(.PartnerID).TransactionInfo("945").Option_IsTrue("DebugMode"))

                'Enum files in directory
                Dim strFile As String = FileSystem.Dir(.FullPath(False), FileAttribute.Normal)
                ' Dir with a pattern starts the enumeration, and Dir() with no argument returns
                ' the next name, ending with an empty string. The call at the end of the loop must
                ' run on every pass, or the loop never moves on.
                Do Until strFile = ""
                    ' Files already renamed with .inprogress are claimed by a run, so they are
                    ' passed over.
                    If strFile.EndsWith(".inprogress") Then
                        'do not reprocess.
                    Else
                        ' A fresh Summary per file keeps counts and first and last shipment
                        ' numbers separate for each file, while keeping the box, summary type and
                        ' write flag.
                        m_Totals = New Summary(m_Totals.Box, strFile, m_Totals.SummaryOf, m_Totals.WriteToDatabase)
                        Dim strFilename As String = IO.Path.Combine(.MailBoxPath, m_Totals.FileName)

                        ' Only the signature plus 16 more characters are read, which is enough to
                        ' compare the partner ID field without loading the whole file.
                        Dim strLine As String = EDIShared.File_ReadCharacters(strFilename, SIGNATURE_EDI_945.Length + 16)
                        If strLine.VBLeft(SIGNATURE_EDI_945.Length).IsEqual(SIGNATURE_EDI_945) Then
                            ' The partner ID is the text after the signature up to the first tab.
                            ' Files for other partners in the same folder are left alone.
                            If strLine.Substring(SIGNATURE_EDI_945.Length).SplitAt(vbTab).LeftHalf.IsEqual(.PartnerID) Then
                                RaiseFoundEvent()
                                ProcessFile(strFilename)
                            End If
                        End If
                    End If
                    strFile = FileSystem.Dir()
                Loop

                Return True
            End With
        End Function

        ''' <summary>
        ''' Reads one file and imports it: collect all lines, mark the file in progress, add sales
        ''' order updates, run everything in one transaction, then report. Returns True unless an
        ''' exception escapes, so a data error shows up only as a failure log entry and the file
        ''' being renamed back.
        ''' </summary>
        Public Overrides Function ProcessFile(ByVal FullName As String, Optional Totals As Summary = Nothing) As Boolean
            MyBase.ProcessFile(FullName, Totals)

            Dim updStatements As New List(Of String)  'Creating List.

            Try
                Using Session As Session = m_User.OpenSession()
                    ' The Shared state lives on between calls and must be reset here; without
                    ' this, rows or details from a previous file would be written again.
                    Shipment_Clear()    'Initialize global variables.
                    m_ShipmentCount = 0
                    m_ShipmentPackCount = 0
                    m_ShipmentItemCount = 0
                    m_Details = New List(Of Details945)
                    m_OrderShipments.Clear()

                    Dim Message As String = ""
                    Dim blnResult As Boolean = False

                    ' File945_Read returns Nothing for a missing file, which skips collection and
                    ' leaves blnResult False.
                    Dim returnedlines() As String = File945_Read(FullName, Message)
                    If returnedlines IsNot Nothing Then
                        m_Totals.TotalLines = returnedlines.Length

                        'read file until done.
                        blnResult = CollectOrders(Session, returnedlines, updStatements, Message)

                        ' Renaming claims the file so another scan skips it. The marker placed
                        ' first in the statement list lets Import945 find the file and move it to
                        ' history after the commit.
                        If blnResult And m_Totals.WriteToDatabase Then
                            System.IO.File.Move(FullName, FullName & ".inprogress")
                            updStatements.Insert(0, "--file:" & FullName)
                        End If
                    End If
                    ' The detail snapshot is copied before UpdateStatements_AddOrders consumes and
                    ' empties it.
                    If m_DebugMode Then EDIExtensions.Extensions.DetailsToString(m_Details, vbCrLf).ToClipBoard(True)
                    If blnResult = True Then
                        ' Order updates are appended after all shipment statements, so the sales
                        ' order changes run after the shipment rows in the same transaction.
                        updStatements = UpdateStatements_AddOrders(Session, m_Totals.WriteToDatabase, updStatements)

                        ' Without WriteToDatabase the file is only validated, and a run that got
                        ' this far counts as success.
                        If m_Totals.WriteToDatabase Then
                            blnResult = Import945(m_User, updStatements, Message)  'all good, write to database.
                        Else
                            blnResult = True
                        End If
                    End If

                    Shipment_Clear()  'finished collecting and validating order, so clear object to enable export of next order.
                    Dim ReleaseMessage As String = ""
                    ' Release945 renames back only files whose "--file:" marker is still in the
                    ' list; Import945 removes the markers before it executes anything.
                    Release945(m_User, updStatements, ReleaseMessage)  'no logic needed for releasing files to be collected again.
                    'Return to form communiating the activity.
                    If blnResult = True Then
                        ' ItemCount reports shipments and LineCount reports shipment item rows,
                        ' not lines of the file.
                        m_Totals.ItemCount = m_ShipmentCount
                        m_Totals.LineCount = m_ShipmentItemCount

                        RaiseLogEvent("success", Log.EntryType.InformationNote)
                    Else
                        ' On failure the .inprogress name, if present, is turned back into the
                        ' original name, so the next scan picks the file up again.
                        ReleaseFile(FullName)
                        RaiseLogEvent(Message, Log.EntryType.ErrorNote)
                        RaiseLogEvent("failure", Log.EntryType.InformationNote)
                    End If
                End Using
                Return True
            Catch ex As Exception
                Dim Message As String = ""
                Release945(m_User, New List(Of String), Message)
                ReleaseFile(FullName)
                RaiseLogEvent(ex.SimpleStack(), Log.EntryType.ErrorNote)
                RaiseLogEvent("failure", Log.EntryType.InformationNote)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Resets the static variables for collecting the next order.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub Shipment_Clear()
            ' Setting m_Shipment to Nothing is what tells CollectOrders there is no pending
            ' shipment to write.
            Try
                m_Order = Nothing
                m_Shipment = Nothing
                m_ShipmentOrder = Nothing
                m_ShipmentPack = Nothing
                m_ShipmentItem = Nothing
                m_ShipmentOrderDetail = Nothing
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Creates global variables for collecting the next order.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub Shipment_New()
            ' Must run before Shipment_ReadLine, since that method and the package and item
            ' readers write into these objects; the collections start empty for each shipment.
            Try
                m_Shipment = New tbShipmentDataRow()
                m_ShipmentOrder = New tbShipmentOrderDataRow()
                m_ShipmentPack = New ObjectModel.Collection(Of tbShipmentPackDataRow)()
                m_ShipmentItem = New ObjectModel.Collection(Of tbShipmentItemDataRow)()
                m_ShipmentOrderDetail = New ObjectModel.Collection(Of tbShipmentOrderDetailDataRow)()
            Catch ex As Exception
                Throw
            End Try
        End Sub

#End Region

#Region " Order Collection "

        ''' <summary>
        ''' Collect all the order data before validating and structuring the data into Orders tables
        ''' </summary>
        ''' <param name="Session"></param>
        ''' <param name="Data"></param>
        ''' <param name="UpdateStatements">Re-use a single collection for all records to order correctly.</param>
        ''' <param name="Message"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CollectOrders(Session As Session, Data As String(), UpdateStatements As List(Of String), ByRef Message As String) As Boolean
            ' Walks the lines in order and builds one shipment at a time, flushing it to
            ' UpdateStatements when the next shipment line or the end of the data arrives. The
            ' first failing line stops the loop, and its number, shipment, package and text are
            ' folded into Message.
            Dim blnResult As Boolean = True
            Dim strCurrentLine As String = ""
            Try
                For intCounter As Integer = 0 To Data.Length - 1
                    strCurrentLine = Data(intCounter)
                    ' LineNumber is one-based; the error text and blank-line warnings quote it.
                    m_Totals.LineNumber = intCounter + 1

                    Dim DataRecord As String = vbTab.ToString & strCurrentLine  'adding a tab on the beginning so the line index column is not considered a value.
                    ' Example: "S<TAB>945<TAB>P1" becomes {"", "S", "945", "P1"}, so element 1 is
                    ' the row type and element 3 the partner ID, as ShipColumn expects.
                    Dim arrSubArray() As String = DataRecord.Split(vbTab)
                    ' Every row type sits at position 1, so ShipColumn.RowType serves for all of
                    ' them.
                    Select Case arrSubArray(ShipColumn.RowType)
                        Case OrderRowType.Shipment
                            ' A new shipment line means the previous shipment is complete. Its
                            ' rows become SQL now, before Shipment_New replaces the shared
                            ' objects.
                            If m_Shipment IsNot Nothing Then
                                'Ship order and get ready to build a new ship order object.
                                UpdateStatements = UpdateStatements_GenerateShipRecords(Session, UpdateStatements)
                            End If

                            ' Length counts the empty leading element, so this rejects lines with
                            ' fewer than 36 fields.
                            If arrSubArray.Length <= ShipColumn.MIN_NUM_COLUMNS Then
                                Message = "Data contains too few columns in record."
                                blnResult = False : Exit For
                            Else
                                'Collect the shipment and its corresponding lines.
                                Shipment_New()
                                blnResult = Shipment_ReadLine(Session, arrSubArray, Message)
                                If Not blnResult Then
                                    If Message.IsEmpty Then
                                        Message = "Error reading Shipment line."
                                    End If
                                    Exit For
                                End If

                                With m_Totals
                                    If m_Totals.WriteToDatabase Then
                                        ' FirstID keeps the first shipment number of the file and
                                        ' LastID the latest; both are set only when real numbers
                                        ' are drawn.
                                        .FirstID = .FirstID.IfEmpty(m_Shipment.ShipmentNumber)
                                        .LastID = m_Shipment.ShipmentNumber
                                    End If
                                End With
                            End If
                        Case OrderRowType.Line
                            'EDI 945 does not hold line level data, moving on.
                        Case OrderRowType.Package
                            ' GUIDShipment is set near the end of Shipment_ReadLine, so an empty
                            ' value means no shipment line has been read successfully.
                            If m_Shipment Is Nothing OrElse m_Shipment.GUIDShipment.IsEmpty Then
                                Message = "Package line encountered without preceding Shipment."
                                blnResult = False : Exit For
                            ElseIf arrSubArray.Length <= PkgColumn.MIN_NUM_COLUMNS Then
                                Message = "Data contains too few columns in record."
                                blnResult = False : Exit For
                            ElseIf Package_ReadLine(Session, arrSubArray, Message).IsFalse Then
                                If Message.IsEmpty Then
                                    Message = "Error reading Package line: "
                                End If
                                blnResult = False : Exit For
                            End If
                        Case OrderRowType.Item
                            ' An item line with no package before it gets a default package with
                            ' an empty UCC128, so every item row has a pack to point to. A later
                            ' package line adds a second pack rather than replacing this one.
                            If m_ShipmentPack.Count = 0 Then
                                '************************************************************************************************
                                '* this handles the creation of a default package for import. we will need to add UCC128s to the *
                                '* UCC128 exchange table and then make the appropriate changes to manually assign or leave as a *
                                '* default package, based on the UCC128 setting in the first package record.                     *
                                '************************************************************************************************
                                Dim NewPackage() As String = Split("P" & vbTab & vbTab & vbTab, vbTab)
                                ' Split gives {"P", "", "", ""}. This array has no leading empty
                                ' element, but Package_ReadLine reads only index 2, which is
                                ' blank, so the pack gets an empty PackageID.
                                If Package_ReadLine(Session, NewPackage, Message).IsFalse Then
                                    If Message.IsEmpty Then
                                        Message = "Error creating default Package line: "
                                    End If
                                    blnResult = False : Exit For
                                End If
                            End If
                            ' The column check runs after the default package is made, so a short
                            ' item line still leaves that package in place when the error stops
                            ' the file.
                            If arrSubArray.Length <= ItemColumn.MIN_NUM_COLUMNS Then
                                Message = "Data contains too few columns in record."
                                blnResult = False : Exit For
                            ElseIf Item_ReadLine(Session, arrSubArray, Message).IsFalse Then
                                If Message.IsEmpty Then
                                    Message = "Error reading Item line."
                                End If
                                blnResult = False : Exit For
                            End If
                        Case Else
                            Dim strRowType As String = arrSubArray(ShipColumn.RowType)
                            ' A line that is empty or holds only tabs is logged as a warning and
                            ' skipped; any other unknown row type stops the file.
                            If strCurrentLine.Trim(vbTab).IsEmpty Then
                                Message = "At line {0}, skipping blank line.".FormatWith(m_Totals.LineNumber)
                                RaiseLogEvent(Message, Log.EntryType.WarningNote)
                                Message = ""    'Do not error
                            ElseIf Message.IsEmpty Then
                                Message = ("Invalid/unknown line type " & arrSubArray(ShipColumn.RowType).QuotedText() & ".")
                                blnResult = False : Exit For
                            End If
                    End Select
                    RaiseLogEvent("", Log.EntryType.InformationNote)
                Next

                ' Nothing in the loop writes the final shipment, so this call is what emits it.
                If blnResult = True Then
                    'write the last order to database (if there are no errors, done when no more hdr records found.)
                    UpdateStatements = UpdateStatements_GenerateShipRecords(Session, UpdateStatements)
                Else
                    Dim InMessage As String = ""
                    If m_Shipment IsNot Nothing AndAlso m_Shipment.WarehouseShipmentNumber.Length > 0 Then InMessage = "in Shipment " & m_Shipment.WarehouseShipmentNumber & ", "
                    If m_ShipmentPack IsNot Nothing AndAlso m_ShipmentPack.Count > 0 AndAlso m_ShipmentPack.Item(m_ShipmentPack.Count - 1).PackageID.Length > 0 Then InMessage &= "in Package " & m_ShipmentPack.Item(m_ShipmentPack.Count - 1).PackageID & ", "
                    Message = "At line {0}, {1}{2} Contents of line:{3}".FormatWith(m_Totals.LineNumber, InMessage, Message, strCurrentLine.Replace(vbTab, ","))
                    blnResult = False
                End If

                RaiseLogEvent("", Log.EntryType.InformationNote)
            Catch ex As Exception
                ' Exceptions from the readers and lookups land here with only their text; the line
                ' context built above is not added.
                Message = ex.Message
                blnResult = False
            End Try

            Return blnResult
        End Function

#Region " Order Collection Global Variables "

        ''' <summary>
        ''' Finds the order detail an item line refers to. The vendor product ID, product UPC and
        ''' container UPC are tried in that order against ProductID, then against
        ''' AlternateProductID, then against UPC. Each ElseIf compares True with a lookup result, so
        ''' the chain stops at the first lookup that finds a row, and empty identifiers are skipped.
        ''' </summary>
        Private Shared Function Details_FindByProduct(GUIDOrder As String, VendProductID As String, ProductUPC As String, ContainerUPC As String, ByRef FoundItem As Details945) As Boolean
            ' Only details of this order are searched, using the unwrapped GUID and ignoring case.
            m_MatchValue = GUIDOrder.UnWrap()
            Dim MatchList As List(Of Details945) = m_Details.FindAll(AddressOf Details_MatchGUIDOrder)
            If MatchList.Count = 0 Then Return False

            Dim matchResult As Boolean = True  'Allows user to control what on the match result indicates a "match."

            'PRODUCT or CONTAINER
            If matchResult = Details_FindProductID(VendProductID, MatchList, FoundItem) Then
            ElseIf matchResult = Details_FindProductID(ProductUPC, MatchList, FoundItem) Then
            ElseIf matchResult = Details_FindProductID(ContainerUPC, MatchList, FoundItem) Then

                'PRODUCT or CONTAINER in IDs
            ElseIf matchResult = Details_FindAlternateProductID(VendProductID, MatchList, FoundItem) Then
            ElseIf matchResult = Details_FindAlternateProductID(ProductUPC, MatchList, FoundItem) Then
            ElseIf matchResult = Details_FindAlternateProductID(ContainerUPC, MatchList, FoundItem) Then

                'PRODUCT or CONTAINER in UPCs
            ElseIf matchResult = Details_FindUPC(VendProductID, MatchList, FoundItem) Then
            ElseIf matchResult = Details_FindUPC(ProductUPC, MatchList, FoundItem) Then
            ElseIf matchResult = Details_FindUPC(ContainerUPC, MatchList, FoundItem) Then
            End If

            Return FoundItem IsNot Nothing
        End Function
        ''' <summary>
        ''' Narrows the rows accepted by Match first to those in a partner warehouse (when any are),
        ''' then to rows that still have scheduled quantity, and returns the first survivor in list
        ''' order. Throws when matching rows exist but none has quantity left, which stops the item
        ''' line with that quantity message.
        ''' </summary>
        Private Shared Function Details_Find(List As List(Of Details945), Match As Predicate(Of Details945)) As Details945
            Dim Result As List(Of Details945) = List.FindAll(Match)
            If Result.Count = 0 Then
                Return Nothing
            Else
                'prefer the row that matches warehouse
                Dim HasWarehouse As List(Of Details945) = Result.FindAll(AddressOf Details_MatchWarehouse)
                ' If no matching row is in a partner warehouse, all matching rows are kept rather
                ' than none.
                If HasWarehouse.Count = 0 Then
                    HasWarehouse = Result.FindAll(AddressOf Details_MatchQuantity)

                Else
                    HasWarehouse = HasWarehouse.FindAll(AddressOf Details_MatchQuantity)
                End If

                If HasWarehouse.Count = 0 Then  'Produces an error
                    ' m_MatchValue still holds the identifier being searched, since it is set just
                    ' before this call; the order number comes from the shared m_Order.
                    Throw New Exception("Quantity already satisfied for {0} on order {1}.".FormatWith(m_MatchValue, m_Order.OrderNumber))

                ElseIf HasWarehouse.Count = 1 Then
                    Return HasWarehouse(0)
                ElseIf HasWarehouse.Count > 1 Then
                    Return HasWarehouse(0)
                Else
                    Throw New Exception("Unknown problem matching product {0} on order {1}.".FormatWith(m_MatchValue, m_Order.OrderNumber))
                End If
            End If
        End Function
        ''' <summary>
        ''' Empty identifiers return False without searching, so a blank column never matches a
        ''' detail whose ProductID is blank.
        ''' </summary>
        Private Shared Function Details_FindProductID(ProductID As String, List As List(Of Details945), ByRef FoundItem As Details945) As Boolean
            If ProductID.IsEmpty() Then Return False

            m_MatchValue = ProductID
            FoundItem = Details_Find(List, AddressOf Details_MatchProductID)
            Return FoundItem IsNot Nothing
        End Function
        Private Shared Function Details_FindAlternateProductID(AlternateProductID As String, List As List(Of Details945), ByRef FoundItem As Details945) As Boolean
            If AlternateProductID.IsEmpty() Then Return False

            m_MatchValue = AlternateProductID
            FoundItem = Details_Find(List, AddressOf Details_MatchAlternateProductID)
            Return FoundItem IsNot Nothing
        End Function
        Private Shared Function Details_FindUPC(UPC As String, List As List(Of Details945), ByRef FoundItem As Details945) As Boolean
            If UPC.IsEmpty() Then Return False

            m_MatchValue = UPC
            FoundItem = Details_Find(List, AddressOf Details_MatchUPC)
            Return FoundItem IsNot Nothing
        End Function
        ''' <summary>
        ''' Unlike the product lookups, this takes the first row with that GUID, with no warehouse
        ''' or quantity filter.
        ''' </summary>
        Private Shared Function Details_FindGUIDOrderDetail(GUIDOrderDetail As String, List As List(Of Details945), ByRef FoundItem As Details945) As Boolean
            m_MatchValue = GUIDOrderDetail
            FoundItem = List.Find(AddressOf Details_MatchGUIDOrderDetail)
            Return FoundItem IsNot Nothing
        End Function

        ''' <summary>
        ''' Each predicate compares one Details945 field with m_MatchValue, ignoring case, and only
        ''' gives meaningful results once m_MatchValue has been set.
        ''' </summary>
        Private Shared Function Details_MatchGUIDOrder(Value As Details945) As Boolean
            Return String.Equals(Value.GUIDOrder, m_MatchValue, StringComparison.InvariantCultureIgnoreCase)
        End Function
        Private Shared Function Details_MatchGUIDOrderDetail(Value As Details945) As Boolean
            Return String.Equals(Value.GUIDOrderDetail, m_MatchValue, StringComparison.InvariantCultureIgnoreCase)
        End Function
        Private Shared Function Details_MatchProductID(Value As Details945) As Boolean
            Return String.Equals(Value.ProductID, m_MatchValue, StringComparison.InvariantCultureIgnoreCase)
        End Function
        Private Shared Function Details_MatchAlternateProductID(Value As Details945) As Boolean
            Return String.Equals(Value.AlternateProductID, m_MatchValue, StringComparison.InvariantCultureIgnoreCase)
        End Function
        Private Shared Function Details_MatchUPC(Value As Details945) As Boolean
            Return String.Equals(Value.UPC, m_MatchValue, StringComparison.InvariantCultureIgnoreCase)
        End Function
        ''' <summary>
        ''' Whether a row still counts as open is decided by HasScheduledQty in Details945.
        ''' </summary>
        Private Shared Function Details_MatchQuantity(Value As Details945) As Boolean
            Return Value.HasScheduledQty()
        End Function
        Private Shared Function Details_MatchWarehouse(Value As Details945) As Boolean
            ' A detail qualifies when its warehouse GUID appears in m_PartnerWarehouse, as tested
            ' by ContainsThis.
            Return m_PartnerWarehouse.ContainsThis(Value.GUIDWarehouse)
        End Function

#End Region

#End Region

#Region " File Collection "

        ''' <summary>
        ''' Returns all lines of the file, or Nothing if it does not exist; an empty file gives an
        ''' empty array. When the first six characters differ from SIGNATURE_EDI_945, only Message
        ''' is set and the lines are still returned.
        ''' </summary>
        Protected Function File945_Read(FilePath As String, ByRef Message As String) As String()
            Try
                Dim Result() As String = Nothing
                If IO.File.Exists(FilePath) Then
                    Result = IO.File.ReadAllLines(FilePath)
                End If

                If Result Is Nothing OrElse Result.Length = 0 Then
                    'returning nothing because no data found.
                ElseIf Result(0).Substring(0, 6) <> SIGNATURE_EDI_945 Then
                    Message = FilePath.QuotedText & " does not appear to be a valid Jaltalor EDI 945 file." & Environment.NewLine &
                        "First line must be a Shipment line."
                End If

                Return Result
            Catch ex As Exception
                Throw
            End Try
        End Function

#End Region

#Region " Import Records "

        ''' <summary>
        ''' Runs the collected SQL inside one transaction and, after the commit, moves the files
        ''' named by "--file:" entries to history. Those entries are stripped from UpdateStatements
        ''' first because they are not SQL, so the caller's list changes. Returns False with Message
        ''' set for an empty list or any failure.
        ''' </summary>
        Public Function Import945(User As User, UpdateStatements As List(Of String), ByRef Message As String) As Boolean
            Try
                If UpdateStatements Is Nothing Then
                    Message = "UpdateStatements missing."
                    Return False
                ElseIf UpdateStatements.Count = 0 Then
                    Message = "No UpdateStatements found."
                    Return False
                End If
                Message = ""

                Dim InProgressFiles As List(Of String) = UpdateStatements_ExtractFiles(UpdateStatements)
                ' If any statement declares a variable, each statement runs as its own command,
                ' which keeps every declaration in a separate batch, since T-SQL rejects declaring
                ' the same name twice in one batch. Otherwise up to 100 statements are joined per
                ' command.
                Dim InsertTable As Boolean = UpdateStatements_ToString(UpdateStatements).ContainsThis("declare @")

                Using Session As Session = User.OpenSession()
                    Using myTrans As Transaction = Session.Connections.BeginTransaction
                        Try
                            Dim batchSize As Integer = If(InsertTable, 1, 100)
                            ' Example: 250 statements with no declarations run as three commands
                            ' of 100, 100 and 50 statements, joined by newlines.
                            For offset As Integer = 0 To UpdateStatements.Count - 1 Step batchSize
                                Dim itemCount As Integer = UpdateStatements.Count - offset
                                itemCount = If(itemCount > batchSize, batchSize, itemCount)
                                Dim strSQL As String = String.Join(Environment.NewLine, UpdateStatements.GetRange(offset, itemCount).ToArray())

                                If m_DebugMode Then strSQL.ToClipBoard(False)
                                Session.Connections.ExecuteADODotNetCommand(strSQL)
                            Next

                            myTrans.Commit()
                            ' Files move to history only after the commit. If a batch fails, the
                            ' catch returns before this, and the caller renames the file back.
                            EDIShared.EDIFile_MoveToHistory(InProgressFiles, "--file:", ".inprogress")
                        Catch ex As Exception
                            Message = "Error writing records:" & ex.Message
                            ' The transaction is closed without a commit when any batch fails, and
                            ' the Using blocks then dispose it and the session.
                            myTrans.Close()
                            Return False
                        End Try
                    End Using
                End Using

                Message = "All collected records successfully written to database."
                Return True
            Catch ex As Exception
                Message = ex.Message
                Return False
            End Try
        End Function

#End Region

#Region " Item "

        ''' <summary>
        ''' Turns one item line into one or more shipment item rows. The shipped quantity is spread
        ''' over matching order details: each pass caps its row at the detail's outstanding quantity
        ''' and carries the excess to the next pass, where Details_Find picks another open detail or
        ''' throws. Each row is tied to the last package and tallied into the shipment-order detail
        ''' and the pack, and lot numbers are checked against stock.
        ''' </summary>
        Private Function Item_ReadLine(Session As Session, Data() As String, ByRef Message As String) As Boolean
            Try
                Dim FoundItem As Details945 = Nothing
                ' The While loop runs only for positive amounts, so a quantity of zero or less
                ' adds no rows.
                Dim dblQuantity As Decimal = CDec2(Data(ItemColumn.QtyShipped))
                Dim Pack As tbShipmentPackDataRow = m_ShipmentPack.Item(m_ShipmentPack.Count - 1)

                Dim JustCreated As Boolean = True
                While dblQuantity > 0
                    m_ShipmentItem.Add(New tbShipmentItemDataRow())
                    With m_ShipmentItem.Item(m_ShipmentItem.Count - 1)
                        .GUIDShipmentItem = GetGUID()
                        .GUIDShipmentOrder = m_ShipmentOrder.GUIDShipmentOrder

                        If Not Details_FindByProduct(m_ShipmentOrder.GUIDOrder, Data(ItemColumn.VendProductID), Data(ItemColumn.ProductUPC), Data(ItemColumn.ContainerUPC), FoundItem) Then
                            Message = "Product {0} not found on order {1}.".FormatWith(Data(ItemColumn.VendProductID).IfEmpty(Data(ItemColumn.ProductUPC)).IfEmpty(Data(ItemColumn.ContainerUPC)), m_Order.OrderNumber)
                            Return False
                        End If

                        'Verify all is the same if provided.
                        If Data(ItemColumn.UOM).IsEmpty Then
                            'No need to check units of measure.
                        ElseIf FoundItem.DisplayUnit.IsEqual(Data(ItemColumn.UOM)) AndAlso Not FoundItem.Unit.IsEqual(FoundItem.DisplayUnit) Then
                            'User wants to work in display unit and they are different, so convert to display units.
                            If JustCreated Then dblQuantity = CDec2(Data(ItemColumn.QtyShipped)) * FoundItem.DisplayUnitFactor  'Only need to change it once.

                        ElseIf Not FoundItem.Unit.IsEqual(Data(ItemColumn.UOM)) Then
                            ' The message names both accepted units only when the display unit
                            ' differs from the base unit.
                            Message = "Unit of measure received (" & Data(ItemColumn.UOM) & ") must match order unit of measure (" & If(FoundItem.Unit.IsEqual(FoundItem.DisplayUnit), FoundItem.Unit, "either " & FoundItem.Unit & " or " & FoundItem.DisplayUnit) & ")."
                            Return False
                        End If
                        ' At this point the UOM was blank, or matched the base unit, or matched a
                        ' different display unit, in which case the first pass multiplied the
                        ' quantity. Example: a base unit EA with display unit CS and factor 12
                        ' turns 2 CS into 24 EA; later passes carry an already converted excess,
                        ' which is why the conversion depends on JustCreated. WasShipped makes
                        ' UpdateStatements_AddOrders schedule this detail and add its lots.
                        FoundItem.WasShipped = True

                        .GUIDOrderDetail = FoundItem.GUIDOrderDetail
                        .GUIDShipmentPack = Pack.GUIDShipmentPack
                        .LineNumber = FoundItem.LineNumber

                        'LotNumbers
                        FoundItem.QtyShipped += dblQuantity
                        ' Example: 10 shipped against a detail with 6 outstanding and nothing
                        ' shipped yet raises QtyShipped to 10, giving QtyOver 4. The detail is
                        ' capped at 6, this row gets 6, and 4 carries into the next pass.
                        Dim QtyOver As Decimal = 0
                        If FoundItem.QtyShipped > FoundItem.QtyOutstanding Then
                            QtyOver = FoundItem.QtyShipped - FoundItem.QtyOutstanding
                            FoundItem.QtyShipped = FoundItem.QtyOutstanding
                            .QtyShipped = dblQuantity - QtyOver
                        Else
                            .QtyShipped = dblQuantity
                        End If

                        ' The lot column wins over the serial column; when both are blank, no lot
                        ' is recorded or checked.
                        Dim strLotNumber As String = Data(ItemColumn.LotNumber).IfEmpty(Data(ItemColumn.SerialNumber))
                        If strLotNumber.IsNotEmpty Then
                            ' A second session from the same user serves the warehouse ID and
                            ' lot-command lookups, while the lots table is read through the first
                            ' session.
                            Using Session2 As Session = Session.User.OpenSession()
                                'Find the Lot on Partner and Item's Warehouse.
                                Dim strWarehouseID As String = Session2.Company.GetWarehouseIDFromGUIDWarehouse(FoundItem.GUIDWarehouse)
                                ' Lots are fetched for this product in the detail's warehouse with
                                ' a far-future cutoff date, then searched by LotNumber.
                                Dim dtLots As DataTable = Inventory.GetLotsTable(Session, FoundItem.GUIDProduct, FoundItem.GUIDWarehouse, Inventory.GetLotsCommand(Session2, False), #12/31/9999#)
                                If dtLots.HasRows.IsFalse Then
                                    Message = "Could not find Lot/Serial {0} in warehouse {1}.".FormatWith(strLotNumber.QuotedText, strWarehouseID.QuotedText)
                                    Return False
                                Else
                                    Dim drLot As DataRow = dtLots.FindItem("LotNumber=" & strLotNumber.DBQuote)
                                    If drLot Is Nothing Then
                                        Message = "Could not find Lot/Serial {0} in warehouse {1}.".FormatWith(strLotNumber.QuotedText, strWarehouseID.QuotedText)
                                        Return False
                                    Else
                                        ' LotDictionary sums the quantity per lot across item
                                        ' lines, leaving out the carried excess;
                                        ' UpdateStatements_AddOrders turns each entry into a lot
                                        ' line.
                                        If FoundItem.LotDictionary.ContainsKey(strLotNumber) Then
                                            FoundItem.LotDictionary(strLotNumber) += dblQuantity - QtyOver
                                        Else
                                            FoundItem.LotDictionary.Add(strLotNumber, dblQuantity - QtyOver)
                                        End If

                                        'Double-check that warehouse has enough lots to cover original file.
                                        Dim OnHand As Decimal = CDec2(drLot("OnHand"), 0D)
                                        ' A shortfall is only logged as an error entry; the item
                                        ' line still succeeds and keeps the lot quantity.
                                        If OnHand < FoundItem.LotDictionary(strLotNumber) Then
                                            'Ensure warehouse has what was asked of it.
                                            Dim strError As String =
                                                "On Order {4}, Lot/Serial {0} only has {1} on hand, but {2} {3} needed.".FormatWith(
                                                strLotNumber.QuotedText, OnHand.ToString("0"), FoundItem.LotDictionary(strLotNumber).ToString("0"),
                                                "is".ToPlural(CLng(FoundItem.QtyShipped)), m_Order.OrderNumber.QuotedText)    'Orders must be 100% available.
                                            RaiseLogEvent(strError, Log.EntryType.ErrorNote)
                                        End If
                                    End If
                                End If
                            End Using
                        End If

                        'Tally up the SOD.
                        ShipmentOrderDetail_Add(m_ShipmentOrder.GUIDShipmentOrder, .GUIDOrderDetail, dblQuantity - QtyOver)
                        ' The excess becomes the next pass's quantity, and zero ends the loop.
                        dblQuantity = QtyOver
                    End With

                    'Tally up the pack.
                    With Pack
                        ' Each pass adds its row's quantity to the pack. Weight is added once per
                        ' file line, so a split line is not weighed twice, while outer and inner
                        ' pack counts are added on every pass.
                        .QtyShipped = CDec2(.QtyShipped) + CDec2(m_ShipmentItem.Item(m_ShipmentItem.Count - 1).QtyShipped)
                        If JustCreated Then .Weight = CDec2(.Weight) + CDec2(Data(ItemColumn.Weight))
                        ' WeightUnit and CarrierPackageID are overwritten by each item, so the
                        ' pack keeps the values of its last item.
                        .WeightUnit = Data(ItemColumn.UOM).IfEmpty(FoundItem.Unit)
                        .OuterPack = CDec2(.OuterPack) + FoundItem.OuterPackQty
                        .InnerPack = CDec2(.InnerPack) + FoundItem.InnerPackQty
                        .CarrierPackageID = Data(ItemColumn.CarrierPackageID)
                        .ShippingCharge = 0
                    End With

                    JustCreated = False
                End While

                Return True

            Catch ex As Exception
                Message = ex.Message
                Return False
            End Try
        End Function

#Region " Shipment Pack "

        ''' <summary>
        ''' Appends a new pack to the current shipment with zero totals, which Item_ReadLine later
        ''' raises. Shipment_ReadLine must already have set the shipment and shipment-order GUIDs.
        ''' </summary>
        Private Function Package_ReadLine(Session As Session, Data() As String, ByRef Message As String) As Boolean
            Try
                'Create new pack
                m_ShipmentPack.Add(New tbShipmentPackDataRow())
                With m_ShipmentPack.Item(m_ShipmentPack.Count - 1)
                    .GUIDShipmentPack = GetGUID()
                    .GUIDShipment = m_Shipment.GUIDShipment
                    ' PackNumber is the pack's one-based position in the shipment.
                    .PackNumber = m_ShipmentPack.Count
                    .QtyShipped = 0
                    .Weight = 0
                    .WeightUnit = ""
                    .OuterPack = 0
                    .InnerPack = 0
                    .CarrierPackageID = ""
                    .ShippingCharge = 0
                    .PackagingCode = "CTN"
                    .PackageID = Data(PkgColumn.UCC128)
                    ' The store location is looked up for the order of the current shipment and
                    ' stored as text.
                    .StoreLocation = ReturnValue(Session,
                                                 "SELECT [StoreLocation] FROM [dbo].[tbEDIOrdersEx] " &
                                                 "WHERE [GUIDOrder]=@GUIDOrder",
                                                 New SqlClient.SqlParameter("@GUIDOrder", m_ShipmentOrder.GUIDOrder)).ToString
                    .ShipmentDate = m_Shipment.ShipmentDate
                End With
                Return True
            Catch ex As Exception
                Message = ex.Message
            End Try
            Return False
        End Function
#End Region

#End Region

#Region " Release 945 "

        ''' <summary>
        ''' Renames each file named by a "--file:" entry back from .inprogress so it can be
        ''' collected again, and reports how many were listed. The entries are removed from the
        ''' given list as a side effect.
        ''' </summary>
        Public Shared Function Release945(User As User, UpdateStatements As List(Of String), ByRef Message As String) As Boolean
            Try
                Dim InProgressFiles As List(Of String) = UpdateStatements_ExtractFiles(UpdateStatements)
                ' Clearing the parameter drops only this method's reference; the caller's list has
                ' already lost its file entries.
                UpdateStatements = Nothing

                For Each strFile As String In InProgressFiles
                    ' Stripping the marker prefix leaves the original path.
                    strFile = strFile.Substring("--file:".Length)
                    ReleaseFile(strFile)
                Next

                Message = InProgressFiles.Count.ToString & " files released for collection again."
                Return True
            Catch ex As Exception
                Message = ex.Message
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Renames FileName.inprogress back to FileName when it exists and does nothing otherwise,
        ''' so a second call has no effect.
        ''' </summary>
        Private Shared Sub ReleaseFile(FileName As String)
            Dim flInProgress As String = FileName & ".inprogress"
            If IO.File.Exists(flInProgress) Then
                IO.File.Move(flInProgress, FileName)
            End If
        End Sub

#End Region

#Region " Shipment "

        ''' <summary>
        ''' Fills m_Shipment and m_ShipmentOrder from a shipment line after checking the partner,
        ''' order and carrier, and loads the order's details into m_Details the first time the order
        ''' appears in the file. Returns False with Message set at the first check that fails.
        ''' </summary>
        Private Function Shipment_ReadLine(Session As Session, Data() As String, ByRef Message As String) As Boolean
            Try
                With m_Shipment
                    'Populate the Shipment.
                    .WarehouseShipmentNumber = Data(ShipColumn.WarehouseShipmentNumber)

                    'VALIDATION ====================================================================================
                    If Data(ShipColumn.PartnerID) = "" Then
                        Message = "Trading Partner ID missing in EDI 945 transaction file."
                        Return False
                    End If

                    ' An empty lookup result is treated as an unknown partner by the check below.
                    .GUIDPartner = ReturnValue(Session, "SELECT [GUIDPartner] FROM [dbo].[tbEDIPartner] WHERE [PartnerID]=@PartnerID",
                                               New SqlClient.SqlParameter("@PartnerID", Data(ShipColumn.PartnerID))).ToString
                    If .GUIDPartner = "" Then
                        Message = "Trading Partner " & Data(ShipColumn.PartnerID).QuotedText() & " not found."
                        Return False
                    End If

                    m_Order = tbOrdersDataRow.OpenByOrderNumber(Session.Connections, Data(ShipColumn.OrderNumber))
                    If m_Order Is Nothing Then
                        Message = "Order " & Data(ShipColumn.OrderNumber) & " not found."
                        Return False

                    Else
                        ' PrevInvoiced is the detail's own QtyShipped, and PrevShipped sums the
                        ' quantities already on shipment items for that detail;
                        ' QtyScheduled_UpdateQty uses both. The left joins add pack sizes and
                        ' alternate IDs, and a product with several alternate ID rows yields
                        ' several rows for one detail.
                        Dim cmdDetails As SqlClient.SqlCommand = SQLCommand_CreateWithParameters(
                                "SELECT " &
                                "d.[GUIDOrder],d.[GUIDOrderDetail],d.[LineNumber],d.[ComponentLevel]," &
                                "d.[QtyOrdered],[PrevInvoiced]=d.[QtyShipped]," &
                                    "[PrevShipped]=COALESCE((SELECT SUM([QtyShipped]) FROM [tbShipmentItem] WHERE [GUIDOrderDetail]=d.[GUIDOrderDetail]),0)," &
                                "d.[Unit],d.[DisplayUnit],d.[DisplayUnitFactor]," &
                                "d.[GUIDWarehouse],d.[GUIDProduct],p.[ProductID],pai.[AlternateProductID],pai.[UPC]," &
                                "p.[InnerPackQty],p.[OuterPackQty] " &
                                "FROM [dbo].[tbOrderDetail] d " &
                                    "LEFT JOIN [dbo].[tbProduct] p " &
                                        "LEFT JOIN [dbo].[ProductAltID] pai ON pai.GUIDProduct=p.GUIDProduct " &
                                    "ON p.[GUIDProduct]=d.[GUIDProduct] " &
                                "WHERE [GUIDOrder]=@GUIDOrder",
                                    New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@GUIDOrder", m_Order.GUIDOrder)}, False)
                        cmdDetails.Connection = Session.Connections.ConnectionADODotNet
                        ' A missing table ends the read with False and no message, so
                        ' CollectOrders supplies its generic shipment error.
                        Dim dtDetails As DataTable = ReturnDataTable(cmdDetails, "Data", False)
                        If dtDetails Is Nothing Then Return False

                        m_MatchValue = m_Order.GUIDOrder.UnWrap()
                        ' Each shipment line for an order replaces this entry, so the order's
                        ' updates use the last shipment read for it.
                        m_OrderShipments(m_MatchValue) = m_Shipment
                        ' Details are loaded only the first time an order appears in the file, so
                        ' a second shipment for the same order keeps adding to the same quantities
                        ' and lots.
                        If m_Details.FindAll(AddressOf Details_MatchGUIDOrder).Count = 0 Then
                            For intRow As Integer = 0 To dtDetails.Rows.Count - 1
                                With dtDetails.Rows(intRow)
                                    ' Only the first returned row per GUIDOrderDetail is kept, so
                                    ' when a product has several alternate IDs, only that row's
                                    ' AlternateProductID and UPC can be matched.
                                    m_MatchValue = .Item("GUIDOrderDetail").ToString

                                    'If Not already exists, create it. Otherwise, just read and update it.
                                    If m_Details.FindAll(AddressOf Details_MatchGUIDOrderDetail).Count = 0 Then
                                        m_Details.Add(New Details945(dtDetails.Rows(intRow)))
                                    End If
                                End With
                            Next
                        End If
                    End If
                    'END VALIDATION  ===============================================================================

                    'Write shipment, since new
                    .GUIDShipment = GetGUID()
                    ' The shipment order links this shipment to the order, and the package and
                    ' item rows use these GUIDs.
                    m_ShipmentOrder.GUIDShipmentOrder = GetGUID()
                    m_ShipmentOrder.GUIDShipment = .GUIDShipment
                    m_ShipmentOrder.GUIDOrder = m_Order.GUIDOrder
                    .GUIDCustomer = m_Order.GUIDCustomer
                    ' Dates are taken only when they pass IsValidEDIDate; otherwise the fields
                    ' keep their initial values.
                    If Data(ShipColumn.ReqDelivery).IsValidEDIDate() Then .ScheduledDeliveryDate = Data(ShipColumn.ReqDelivery).EDIDateToDate()
                    ' A shipment number is drawn from GetNextNumber only when writing to the
                    ' database; validation runs use a fixed text instead.
                    If m_Totals.WriteToDatabase Then
                        .ShipmentNumber = GetNextNumber(Session.Connections.ConnectionADODotNet, Nothing, "Shipment", True).ToString
                    Else
                        .ShipmentNumber = "dummynumber"
                    End If
                    .ShipmentStatus = "S"
                    If Data(ShipColumn.SchedShipDate).IsValidEDIDate() Then .ShipmentDate = Data(ShipColumn.SchedShipDate).EDIDateToDate()
                    .CreatedBy = "EDI"
                    .CreatedDate = Now()
                    .UpdatedBy = Session.User.LogonID
                    .UpdatedDate = Now()
                    .ReadyToPrint = False
                    .Printed = True
                    .Exported856 = False
                    .NumberOfPieces = NullIf(Data(ShipColumn.NumberOfPieces), "")
                    .GrossWeight = NullIf(Data(ShipColumn.GrossWeight), "")
                    .GrossWeightUnit = Data(ShipColumn.GrossWeightUnit)
                    .Carrier = ReturnValue(Session, "SELECT [Carrier] FROM [dbo].[tbCarrier] WHERE [SCACCode]=@SCACCode",
                                           New SqlClient.SqlParameter("@SCACCode", Data(ShipColumn.CarrierSCAC))).ToString
                    ' A blank SCAC falls back to the order's carrier, while a SCAC that is given
                    ' but unknown stops the file.
                    If .Carrier = "" Then
                        If Data(ShipColumn.CarrierSCAC).Length > 0 Then
                            Message = "Carrier(SCAC) " & Data(ShipColumn.CarrierSCAC).QuotedText() & " not found.  Please check Jaltalor Carrier List setup."
                            Return False
                        Else
                            .Carrier = m_Order.Carrier
                        End If
                    End If
                    ' Index 42 exists only if the line has at least 42 fields, because the array
                    ' has one extra element at the front. Shorter lines leave the service blank,
                    ' so the order's service can fill it.
                    If 42 <= UBound(Data) Then .CarrierService = Data(ShipColumn.CarrierService)
                    If .CarrierService = "" Then
                        ' The order's service is copied only when the shipment uses the order's
                        ' carrier, so a different carrier never inherits it.
                        If .Carrier = m_Order.Carrier Then
                            .CarrierService = m_Order.CarrierService
                        End If
                    End If
                    ' The billing option is resolved against the carrier chosen above. A missing
                    ' configuration comes back as the exception thrown by GetFreightCollect, and
                    ' its text becomes the error.
                    If 43 <= UBound(Data) AndAlso Data(ShipColumn.CarrierBilling).IsNotEmpty Then
                        Try
                            .FreightCollect = GetFreightCollect(Session, .Carrier, Data(ShipColumn.CarrierBilling))
                        Catch aex As ACCTivateException
                            Message = aex.Message
                            Return False
                        End Try
                    End If
                    .CarrierReference = Data(ShipColumn.CarrierReference)
                    .TransportationType = Data(ShipColumn.TransMethod)
                    .Routing = Data(ShipColumn.Routing)
                    .BillOfLading = Data(ShipColumn.BillOfLading)
                    .ShipToAttn = Data(ShipColumn.ShipToAttn)
                    .ShipToAddress1 = Data(ShipColumn.ShiptoAddress1)
                    .ShipToAddress2 = Data(ShipColumn.ShiptoAddress2)
                    .ShipToAddress3 = Data(ShipColumn.ShiptoAddress3)
                    .ShipToAddress4 = ""
                    .ShipToCity = Data(ShipColumn.ShipToCity)
                    .ShipToState = Data(ShipColumn.ShipToState)
                    .ShipToZip = Data(ShipColumn.ShipToZip)
                    .ShipToCountry = Data(ShipColumn.ShipToCountry)
                    ' The ship-to location ID comes from the order's location, not from the
                    ' address fields in the file.
                    .ShipToLocation = ReturnValue(Session, "SELECT [LocationID] FROM [dbo].[tbCustomerShip] WHERE [GUIDLocation]=@GUIDLocation",
                                                   New SqlClient.SqlParameter("@GUIDLocation", m_Order.GUIDLocation)).ToString
                    .ContactName = m_Order.ContactName
                    .ContactPhoneNumber = m_Order.ContactPhoneNumber

                    ' NumberOfPieces was set earlier from the raw text; this CDec2 value is the
                    ' one that remains.
                    .NumberOfPieces = CDec2(NullIf(Data(ShipColumn.NumberOfPieces), ""))
                    ' ShippingCharge is the shipment total that
                    ' ShippingCharges_DistributeToPackages later spreads over the packs.
                    .ShippingCharge = CDec2(NullIf(Data((ShipColumn.ShippingCharge)), ""))

                End With
                Return True
            Catch ex As Exception
                Message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Adds quantity to the current shipment's row for GUIDOrderDetail, creating the row on
        ''' first use, so a detail split over several item lines or passes ends up as one row.
        ''' Example: 6 and then 4 for the same detail give one row with QtyScheduled 10.
        ''' </summary>
        Private Sub ShipmentOrderDetail_Add(GUIDShipmentOrder As String, GUIDOrderDetail As String, QtyShipped As Decimal)
            Dim FoundIt As Boolean = False
            For Each Row As tbShipmentOrderDetailDataRow In m_ShipmentOrderDetail
                If Row.GUIDOrderDetail = GUIDOrderDetail Then
                    ' ZeroIfNull covers a row whose QtyScheduled is still null.
                    Row.QtyScheduled = ZeroIfNull(Row.QtyScheduled) + QtyShipped
                    FoundIt = True
                    Exit For
                End If
            Next

            If FoundIt = False Then
                'Create new line for detail line.
                m_ShipmentOrderDetail.Add(New tbShipmentOrderDetailDataRow())
                With m_ShipmentOrderDetail.Item(m_ShipmentOrderDetail.Count - 1)
                    .GUIDShipmentOrderDetail = GetGUID()
                    .GUIDShipmentOrder = GUIDShipmentOrder
                    .GUIDOrderDetail = GUIDOrderDetail
                    .QtyScheduled = QtyShipped
                End With
            End If
        End Sub

        ''' <summary>
        ''' Shipping Charges were summed by warehouse and shipto. However, each shipmentPack needs its own shipping charge (which should be an even distribution since we have selected by shipto.)
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ShippingCharges_DistributeToPackages()
            'Read shipment header file.
            Dim dblShippingCharges As Decimal? = CDec2(m_Shipment.ShippingCharge)
            ' With a zero charge the packs keep the zero charge set when they were created.
            If dblShippingCharges = 0 Then Exit Sub

            Try
                Dim intCases As Integer = m_ShipmentPack.Count
                ' Example: 10.00 over 3 packs gives 3.33 each with 0.01 left, so the first pack
                ' gets 3.34. 10.00 over 6 packs gives 1.67 each, which overshoots by 0.02, so the
                ' first pack gets 1.65. The remainder is exact because it is computed from the
                ' rounded share.
                Dim intCharge As Decimal? = SymArithRound(dblShippingCharges / intCases, 2)

                'Determine remainder to assign to the first pack.
                Dim intLastCharge As Decimal? = CDec2(dblShippingCharges - (intCases * intCharge))
                'assign final shipping charge information
                Dim intConditionalCharge As Decimal? = 0
                For i As Integer = 1 To intCases
                    With m_ShipmentPack.Item(i - 1)
                        ' Only the first pack takes the remainder, whether it is positive or
                        ' negative.
                        intConditionalCharge = If(intLastCharge <> 0 AndAlso i = 1, intLastCharge, 0)
                        .ShippingCharge = intCharge + intConditionalCharge
                    End With
                Next
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Returns the FreightCollect flag configured for the carrier and billing option. The
        ''' active options are loaded once into a Static table and reused by later calls on the same
        ''' instance, so changes made after that first load are not seen.
        ''' </summary>
        Private Function GetFreightCollect(Session As Session, Carrier As String, BillingOption As String) As Boolean
            Static dt As DataTable = Nothing

            If dt Is Nothing Then
                dt = New DataTable
                Using da As New SqlClient.SqlDataAdapter("SELECT Carrier,BillingOption,FreightCollect FROM tbCarrierBillingOptions WHERE Active=1", Session.Connections.ConnectionADODotNet)
                    da.Fill(dt)
                End Using
            End If

            ' DBQuote quotes the values for the DataTable filter, and the first matching row wins.
            Dim drv() As DataRow = dt.Select("Carrier=" & Carrier.DBQuote() & " AND BillingOption=" & BillingOption.DBQuote)
            If drv.Length > 0 Then
                Return drv(0).Field(Of Boolean)("FreightCollect")
            Else
                Throw New ACCTivateException("Could not find configuration for carrier {0}, billing option {1} in Configuration Management, Sales Orders -> Carrier Billing Option".FormatWith(Carrier.QuotedText, BillingOption.QuotedText))
            End If

        End Function

#End Region

#Region " Sales Order "

        ''' <summary>
        ''' Works through m_Details one order at a time until the list is empty. For each order it
        ''' loads the sales order, marks it shipped in the workflow, sets scheduled quantities and
        ''' lots for shipped lines, reschedules top-level parent lines, and appends the order's SQL
        ''' when writing. The list is consumed, so a second call finds nothing.
        ''' </summary>
        Private Function UpdateStatements_AddOrders(Session As Session, WriteToDatabase As Boolean, UpdateStatements As List(Of String)) As List(Of String)
            Try
                's = shipped
                Dim OrderStatusGUID As String = EDIShared.OrderWorkflowStatus_GetGUID(Session, "S")
                Dim UserName As String = Session.User.LogonID
                Dim TodayDate As Date = Now
                ' When multiple bin locations are off in the options or not licensed, each lot
                ' line takes the location stored on the inventory lot.
                Dim MultipleBinLocations As Boolean = Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") AndAlso Session.Application.License.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.MultipleLocations)   'Remove BinLocationID if turned off.
                While m_Details.Count > 0
                    ' The order of the first remaining detail is processed next; its details are
                    ' removed at the end of the pass, which moves the loop forward.
                    Dim OrderGUID As String = m_Details(0).GUIDOrder
                    m_MatchValue = OrderGUID

                    Dim SelectedDetails As List(Of Details945) = m_Details.FindAll(AddressOf Details_MatchGUIDOrder)

                    If SelectedDetails.Count = 0 Then
                        'Don't do anything.
                    Else
                        Dim SO As New Documents.SalesOrder(Session, OrderGUID, True)
                        ' The lookup needs a shipment for every order in m_Details;
                        ' Shipment_ReadLine adds both together.
                        Dim OrderShipment As tbShipmentDataRow = m_OrderShipments(OrderGUID)
                        With SO
                            .GUIDOrderWorkFlowStatus = OrderStatusGUID
                            .WorkFlowStatusChangedBy = UserName
                            .WorkFlowStatusDate = TodayDate
                            .DeliveryDate = OrderShipment.ShipmentDate
                            .LastShipmentDate = OrderShipment.ShipmentDate

                            .SchedShippingCharge = CDec2(OrderShipment.ShippingCharge)
                        End With

                        Dim UpdParentGUIDs As New HashSet(Of String)
                        For Each Detail As Documents.SalesOrderDetail In SO.SalesOrderDetailsWithComponents
                            Dim strGUIDOrderDetail As String = Detail.GUIDOrderDetail.UnWrap

                            Dim FoundItem As Details945 = Nothing
                            ' The sales order GUID is unwrapped before matching against the file
                            ' snapshot; lines not in the snapshot are left alone.
                            If Details_FindGUIDOrderDetail(strGUIDOrderDetail, SelectedDetails, FoundItem) Then
                                With FoundItem
                                    ' Shipped lines get their quantity scheduled and one lot line
                                    ' for each entry in LotDictionary.
                                    If .WasShipped Then
                                        'For shipped items, update the quantity shipped information.
                                        QtyScheduled_UpdateQty(SO, Detail, FoundItem)
                                        If String.IsNullOrEmpty(Detail.GUIDParentOrderDetail) = False Then
                                            UpdParentGUIDs.Add(Detail.GUIDParentOrderDetail)
                                        End If

                                        For Each obj In .LotDictionary
                                            ' Each lot is looked up by product and lot number; a
                                            ' missing inventory record aborts the whole update
                                            ' through the thrown exception.
                                            Dim lotsSession As Documents.InventoryLotSerials = New Documents.InventoryLotSerials(Session)
                                            Dim lotSession As Documents.InventoryLotSerial = lotsSession.FindByNumber(.GUIDProduct, obj.Key, True, False)

                                            If lotSession Is Nothing Then
                                                Dim strError As String = "Could not find inventory record for Lot/Serial {0} on order {1}.".FormatWith(obj.Key.QuotedText, m_Order.OrderNumber.QuotedText)
                                                Throw New Exception(strError)
                                            Else
                                                Dim ItemLot As Documents.SalesOrderDetailLot = Detail.CreateSalesOrderDetailLot
                                                ItemLot.LotNumber = obj.Key
                                                ' GUIDINVLotSerial is filled from the inventory
                                                ' record only if CreateSalesOrderDetailLot left it
                                                ' empty.
                                                If ItemLot.GUIDINVLotSerial.IsEmpty Then ItemLot.GUIDINVLotSerial = lotSession.GUIDINVLotSerial
                                                ItemLot.Quantity = obj.Value
                                                'Remove BinLocationID if turned off.
                                                If MultipleBinLocations = False Then ItemLot.Location = lotSession.Location
                                            End If
                                        Next
                                    ElseIf Detail.Exported940 _
                                        AndAlso Detail.LineType.IsNotEqual("C") Then
                                        'If no shipments received for an item and the user wants to cancel it rather than back order it, cancel the item.
                                        'Only do this if the 940 file for this item was exported (thus the import file contained it previously.)
                                        '
                                        'Note: If no shipments have been received for an item only.
                                        QtyScheduled_UpdateQty(SO, Detail, FoundItem)
                                        If String.IsNullOrEmpty(Detail.GUIDParentOrderDetail) = False Then
                                            UpdParentGUIDs.Add(Detail.GUIDParentOrderDetail)
                                        End If
                                    End If
                                End With
                            End If
                        Next

                        ' Walks each changed component's parent chain to its top line and
                        ' schedules that top line once. Example: component C under B under A
                        ' records B; the loop finds B, moves to A, finds A has no parent and
                        ' stops, so A is scheduled, and another component under A is skipped
                        ' through UpdGUIDs.
                        Dim UpdGUIDs As New HashSet(Of String)
                        For Each strParentGUID As String In UpdParentGUIDs
                            Dim ItemMasterDetail As Documents.SalesOrderDetail
                            Do
                                ItemMasterDetail = SO.SalesOrderDetails.FindByGUIDOrderDetail(New Guid(strParentGUID))
                                strParentGUID = ItemMasterDetail.GUIDParentOrderDetail
                            Loop Until String.IsNullOrEmpty(strParentGUID)

                            If UpdGUIDs.Contains(ItemMasterDetail.GUIDOrderDetail) = False Then
                                'Safe to schedule
                                ItemMasterDetail.ScheduleLine()
                                UpdGUIDs.Add(ItemMasterDetail.GUIDOrderDetail)
                            End If
                        Next

                        ' SetDefaults runs after all line changes and before the statements are
                        ' generated.
                        SO.SetDefaults()

                        If WriteToDatabase Then
                            Dim Statements As ArrayList = New ArrayList()
                            ' Only non-null commands are turned into SQL text, and they are
                            ' appended after the shipment statements.
                            SO.GenerateUpdateStatements(Statements)
                            For Each Statement As SqlClient.SqlCommand In Statements
                                If Statement IsNot Nothing Then
                                    UpdateStatements.Add(Statement.ToSQL())
                                End If
                            Next
                        End If
                    End If

                    'Remove order from the detail list.
                    m_MatchValue = OrderGUID
                    ' Details_FindGUIDOrderDetail overwrote m_MatchValue during the pass, so it is
                    ' set back to the order GUID first; removing with any other key would leave
                    ' this order in place and the loop would never end.
                    m_Details.RemoveAll(AddressOf Details_MatchGUIDOrder)
                End While
                Return UpdateStatements
            Catch ex As Exception
                Throw
            End Try
        End Function


#Region " Order Logic "

        ''' <summary>
        ''' Sets a line's scheduled quantity from this file's shipped quantity plus earlier
        ''' shipments minus what was invoiced. This happens only when the order is shipped and not
        ''' completed, or has status C; in every other case a warning is logged and the line is left
        ''' as it is.
        ''' </summary>
        Private Sub QtyScheduled_UpdateQty(SO As Documents.SalesOrder, Detail As Documents.SalesOrderDetail, DetailItem As Details945)
            'Helper variables.
            With DetailItem
                If SO.OrderStatus.IsEqual("S") AndAlso CBool(SO.SalesOrderTable.Rows(0).Item("Completed")) = True Then
                    Dim strLogEntry As String = "Order " & SO.OrderNumber & " line " & Detail.LineNumber.ToString & " is marked as complete.  " &
                        "Continuing to process the shipment of product " & Detail.ProductID & " on line " & Detail.LineNumber.ToString & "."
                    RaiseLogEvent(strLogEntry, Log.EntryType.WarningNote)

                ElseIf Not SO.OrderStatus.IsIn("S", "C") Then
                    Dim strLogEntry As String = "Order " & SO.OrderNumber & " is currently marked as " & SO.StatusText & ".  " &
                    "Continuing to process the shipment of product " & Detail.ProductID & " on line " & Detail.LineNumber.ToString & "."
                    RaiseLogEvent(strLogEntry, Log.EntryType.WarningNote)

                Else
                    ' Example: 5 shipped now, 3 on earlier shipments and 2 invoiced give 6. If
                    ' this file shipped more than QtyOutstanding, QtyOutstanding is used instead,
                    ' and a negative result becomes 0.
                    Dim dblQtyScheduled As Decimal = .QtyShipped + .PrevShipped - .PrevInvoiced
                    Dim QtyOutstanding As Decimal = .QtyOutstanding

                    If .QtyShipped > QtyOutstanding Then dblQtyScheduled = QtyOutstanding
                    If dblQtyScheduled < 0 Then dblQtyScheduled = 0

                    Detail.QtyScheduled = dblQtyScheduled
                End If
            End With
        End Sub

#End Region

        ''' <summary>
        ''' Moves every "--file:" entry out of the given list and returns them, so the list passed
        ''' in loses those entries.
        ''' </summary>
        Private Shared Function UpdateStatements_ExtractFiles(ByRef UpdateStatements As List(Of String)) As List(Of String)
            Dim InProgressFiles As New List(Of String)
            InProgressFiles = UpdateStatements.FindAll(AddressOf UpdateStatements_IsCollectedName)
            UpdateStatements.RemoveAll(AddressOf UpdateStatements_IsCollectedName)
            Return InProgressFiles
        End Function
        ''' <summary>
        ''' Emits the current shipment's SQL in this order: shipment, shipment order, packs, items,
        ''' then shipment-order details, so each row comes after the rows whose GUIDs it references.
        ''' It also updates the file totals and spreads the shipping charge over the packs before
        ''' the pack statements are built.
        ''' </summary>
        Private Function UpdateStatements_GenerateShipRecords(Session As Session, UpdateStatements As List(Of String)) As List(Of String)
            Try
                m_ShipmentCount += 1
                m_ShipmentPackCount += m_ShipmentPack.Count
                m_ShipmentItemCount += m_ShipmentItem.Count
                ' Charges must be spread before the pack statements are generated, or every pack
                ' would be written with a zero charge.
                ShippingCharges_DistributeToPackages()

                'Process
                Dim cmd As SqlClient.SqlCommand
                UpdateStatements.Add(m_Shipment.GenerateUpdateStatement(False).ToSQL)
                UpdateStatements.Add(m_ShipmentOrder.GenerateUpdateStatement(False).ToSQL)

                For Each Td As tbShipmentPackDataRow In m_ShipmentPack
                    cmd = Td.GenerateUpdateStatement(False)
                    UpdateStatements.Add(cmd.ToSQL)
                Next
                For Each Td As tbShipmentItemDataRow In m_ShipmentItem
                    cmd = Td.GenerateUpdateStatement(False)
                    UpdateStatements.Add(cmd.ToSQL)
                Next
                For Each Td As tbShipmentOrderDetailDataRow In m_ShipmentOrderDetail
                    cmd = Td.GenerateUpdateStatement(False)
                    UpdateStatements.Add(cmd.ToSQL)
                Next

                Return UpdateStatements
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Case-insensitive prefix test; strings shorter than the marker are never file entries.
        ''' </summary>
        Private Shared Function UpdateStatements_IsCollectedName(Value As String) As Boolean
            If (Value).Length < ("--file:").Length Then Return False
            Return String.Equals((Value).Substring(0, ("--file:").Length), "--file:", StringComparison.InvariantCultureIgnoreCase)
        End Function
        ''' <summary>
        ''' Splits a newline-joined block back into statements, dropping one trailing newline by
        ''' cutting the last two characters, the length of CRLF. Each CRLF becomes CR before the
        ''' split, so a lone CR inside a statement also splits it, and the caller's string is
        ''' changed through ByRef.
        ''' </summary>
        Private Function UpdateStatements_ToList(ByRef UpdateStatements As String) As List(Of String)
            Try
                If UpdateStatements.EndsWith(Environment.NewLine) Then
                    UpdateStatements = UpdateStatements.Substring(0, UpdateStatements.Length - 2)
                End If
                UpdateStatements = UpdateStatements.Replace(Environment.NewLine, vbCr)

                Dim Result As New List(Of String)
                Result.AddRange(UpdateStatements.Split(vbCr))
                Return Result
            Catch
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Joins the statements with newlines and ends with one, so the result can be searched as
        ''' text, as Import945 does for variable declarations; an empty list gives an empty string.
        ''' </summary>
        Private Function UpdateStatements_ToString(UpdateStatements As List(Of String)) As String
            Try
                If UpdateStatements.Count > 0 Then
                    Return String.Join(Environment.NewLine, UpdateStatements.ToArray()) & Environment.NewLine
                Else
                    Return ""
                End If
            Catch
                Throw
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Shipment status codes; Shipment_ReadLine writes the literal "S", the same value as
        ''' Shipped.
        ''' </summary>
        Public NotInheritable Class ShipmentStatus
            Public Const Created As String = "C"
            Public Const Packaged As String = "P"
            Public Const Shipped As String = "S"
            Public Const Cancelled As String = "X"
        End Class

    End Class

End Namespace
