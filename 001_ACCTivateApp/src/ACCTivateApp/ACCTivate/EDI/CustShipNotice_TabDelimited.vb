Imports ACCTivateApp.EDIShared
Imports ADODB
Imports System.Data.SqlClient
Imports System.IO
Imports ACCTivateApp.ACCTivate.EDI.EDIExtensions
Namespace ACCTivateApp.ACCTivate.EDI
    ''' <summary>
    ''' Tab-delimited writer for outbound ship notices. It relies on inherited state:
    ''' m_rsShipmentHeader, m_Totals, m_ShipmentStructure, m_Partner, m_IncludeSSCCAI and the
    ''' session connections.
    ''' </summary>
    Friend Class CustShipNotice_TabDelimited

        Inherits CustShipNotice

        Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
            MyBase.New(User, EDIShared)
        End Sub

        ''' <summary>
        ''' Gives up with False when the base class rejects the mailbox or when the mailbox's
        ''' FileFormat is not exactly "TAB", so only tab-format mailboxes reach ProcessFile.
        ''' </summary>
        Public Overrides Function ProcessMailBox(ByVal Totals As Summary) As Boolean
            Dim OKToContinue As Boolean

            ' Note:  Totals is used in this function.  m_Totals is only shared among
            '         the trailing functions.
            OKToContinue = MyBase.ProcessMailBox(Totals)
            If Not OKToContinue Then
                Return False
            End If

            If Totals.Box.FileFormat <> "TAB" Then
                Return False
            End If

            ' Note:  This function does not accept a fullname.  ProcessFile will
            '        retrieve the fullname from the enumerator.
            Return ProcessFile("", Nothing)
        End Function
        ''' <summary>
        ''' Returns the base result and logs "failure" or "success" as an information note. Totals
        ''' is Nothing when this is called from ProcessMailBox, so the base call must cope with
        ''' that.
        ''' </summary>
        Public Overloads Overrides Function ProcessFile(ByVal FullName As String, Optional ByVal Totals As Summary = Nothing) As Boolean
            If Not MyBase.ProcessFile(FullName, Totals) Then
                RaiseLogEvent("failure", ACCTivate.DataExchange.Log.EntryType.InformationNote)
                Return False
            End If
            If m_Totals.WriteToDatabase.IsFalse() Then
                RaiseLogEvent("success", ACCTivate.DataExchange.Log.EntryType.InformationNote)
                Return True
            End If


            RaiseLogEvent("success", ACCTivate.DataExchange.Log.EntryType.InformationNote)
            Return True
        End Function
        ''' <summary>
        ''' Loads the ID/Value pairs of type 'P' attached to the order's EDI transaction set, found
        ''' through tbEDIOrdersEx. An order with no tbEDIOrdersEx row yields an empty recordset, so
        ''' every lookup in WriteOrderLine comes back blank.
        ''' </summary>
        Private Function AdditionalInfoRS(ByVal GUIDOrder As Object) As Recordset
            Try
                Dim cmdAdditionalInfo As New Command
                With cmdAdditionalInfo
                    .CommandText = "SELECT eai.ID,eai.Value FROM tbEDIAdditionalInformation AS eai INNER JOIN tbEDIOrdersEx AS oex ON eai.GUIDLink=oex.GUIDTransactionSet AND eai.InformationType='P' WHERE oex.GUIDOrder=?"
                    .AppendParameter("GUIDOrder", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDOrder)
                End With
                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmdAdditionalInfo)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Looks up one additional-information value by ID through FilterRS and returns the Value
        ''' of the current row when FilterRS reports a match, otherwise "". For example, ID
        ''' "Department Number" builds the filter ID='Department Number'.
        ''' </summary>
        Private Function AdditionalInfoItem(ByVal Data As Recordset, ByVal ID As String) As String
            Dim Value As String = ""
            If Data.FilterRS(("ID='{0}'".FormatWith(ID))) Then
                Value = Data("Value").AsString()
            End If
            Return Value
        End Function
        ''' <summary>
        ''' Reads GUIDShipment from the current row of m_rsShipmentHeader rather than from a
        ''' parameter, so it must be called while the header is positioned on the shipment being
        ''' written. The result is the CarrierPackageID of the non-voided pack with the lowest
        ''' PackNumber.
        ''' </summary>
        Private Function CarrierPackageID() As String

            Try
                Dim cmdPackageCarrierPackageID As SqlCommand

                cmdPackageCarrierPackageID = Common.SQLCommand_CreateWithParameters("SELECT TOP 1 [CarrierPackageID] FROM [tbShipmentPack] WHERE [GUIDShipment]=@GUIDShipment AND [Voided]=0 ORDER BY [PackNumber]", {
                                                                                    New SqlParameter("@GUIDShipment", m_rsShipmentHeader.Fields("GUIDShipment").Value)
                                                                                    })

                Return Common.CStr2(m_Session.Connections.ReturnValue(cmdPackageCarrierPackageID))
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Writes every shipment still in m_rsShipmentHeader and returns True only when no
        ''' exception was captured. Any exception ends the writing, skips UpdateExportedFlags and is
        ''' turned into EDIErrorMessage, which then drives file cleanup and logging.
        ''' </summary>
        Protected Overrides Function ExportSelectedShipNotices(ByVal ExportPath As String) As Boolean
            Dim EDIErrorMessage As String = ""
            Dim bExportFileStarted As Boolean = False
            Dim tw As StreamWriter = Nothing
            Dim rsShipmentOrder As Recordset
            Dim rsShipmentPack As Recordset
            Dim rsShipmentItem As Recordset
            Dim rsShipmentLot As Recordset
            Dim ShipmentLoop As Integer = 0
            Dim ShipmentHasItems As Boolean
            Dim SystemRow As DataRow

            Try
                'GetShipmentHeaders takes the selection criteria and finds all applicable shipments
                'We're assuming that it returns them sorted by shipmentnumber for breakpoints
                SystemRow = m_Session.Connections.ReturnDataRow("SELECT * FROM [dbo].[tbSystem]", "System")

                'initialize the ShipNotice status
                m_Totals.LineNumber = 0
                ' Progress is counted twice per shipment: once here while writing, and once per
                ' shipment in UpdateExportedFlags, which keeps adding to LineCount. With 5
                ' shipments, TotalLines is 10, writing brings LineCount to 5, and marking brings
                ' it to 10.
                m_Totals.TotalLines = m_rsShipmentHeader.RecordCount * 2

                'if there are no shipments, don't start the file and don't update
                Do While m_rsShipmentHeader.EOF.IsFalse()
                    'we have a shipment to write!  start the export file if we haven't already
                    If bExportFileStarted.IsFalse Then
                        tw = New StreamWriter(ExportPath & ".wrk", False)
                        bExportFileStarted = True
                    End If

                    'write the ship notice header
                    WriteShipmentLine(tw, m_rsShipmentHeader, m_ShipmentStructure, SystemRow)

                    ' ShipmentHasItems picks the whole output shape for this shipment. Its
                    ' negation is passed as IgnoreItems, so a shipment without items gets
                    ' order-level pack figures aggregated across the entire shipment.
                    ShipmentHasItems = (Me.ShipmentItemCount(m_rsShipmentHeader("GUIDShipment").AsGUIDString) > 0)
                    'shipments now in two levels, Shipments have ShipmentOrders (formerly known as invoices).  
                    'Use the new breakpoint level and loop for each to keep my line counts
                    rsShipmentOrder = Me.ShipmentOrdersFromShipmentRS(m_rsShipmentHeader("GUIDShipment").AsGUIDString, ShipmentHasItems.IsFalse())

                    ' Every shipment must produce at least one shipment order. Throwing here is
                    ' caught below, so the file is finalized as a failure and no shipment is
                    ' flagged exported.
                    If rsShipmentOrder.HasRecords().IsFalse() Then
                        Dim sMsg As String = "Found no shipment orders for shipment {0}.".FormatWith(m_rsShipmentHeader("GUIDShipment").AsString())
                        Throw New Exception(sMsg)
                    End If

                    Do While rsShipmentOrder.EOF.IsFalse()

                        'Write the invoice data and the item data
                        WriteOrderLine(tw, rsShipmentOrder)

                        If ShipmentHasItems Then
                            ' PickAndPack writes each pack followed by the items in it. Every
                            ' other structure writes each item, then its lots, then the packs
                            ' holding that item.
                            If m_ShipmentStructure = StructureType.PickAndPack Then
                                ' IgnoreItems False selects only non-voided packs that contain
                                ' items of this shipment order, ordered by PackNumber.
                                rsShipmentPack = ShipmentPacksFromShipmentOrderRS(rsShipmentOrder("GUIDShipmentOrder").AsGUIDString, False)

                                Do While rsShipmentPack.EOF = False

                                    WritePackLine(tw, rsShipmentPack)

                                    ' Filtering by both pack and order matters, because one pack
                                    ' may hold items belonging to several shipment orders.
                                    rsShipmentItem = ShipmentItemsFromShipmentPackRS(rsShipmentPack("GUIDShipmentPack").AsGUIDString, rsShipmentOrder("GUIDShipmentOrder").AsGUIDString)

                                    Do While rsShipmentItem.EOF = False
                                        WriteItemLine(tw, rsShipmentItem)
                                        rsShipmentItem.MoveNext()
                                    Loop
                                    Common.ResetRS(rsShipmentItem)
                                    rsShipmentPack.MoveNext()
                                Loop
                                Common.ResetRS(rsShipmentPack)
                            Else
                                ' Each order detail comes back as a single row whose quantity is
                                ' summed across packs, so an item split over packs is written once
                                ' here.
                                rsShipmentItem = ShipmentItemsFromShipmentOrderRS(rsShipmentOrder("GUIDShipmentOrder").AsGUIDString)

                                Do While rsShipmentItem.EOF = False
                                    WriteItemLine(tw, rsShipmentItem)
                                    rsShipmentLot = ShipmentLotsFromShipmentItemRS(rsShipmentItem("GUIDOrderDetail").AsGUIDString)
                                    Do While rsShipmentLot.EOF = False
                                        WriteLotLine(tw, rsShipmentLot)
                                        rsShipmentLot.MoveNext()
                                    Loop
                                    Common.ResetRS(rsShipmentLot)

                                    ' With IgnoreItems False, only the shipment and order-detail
                                    ' GUIDs reach the query; the shipment-order argument is used
                                    ' only in the IgnoreItems variant.
                                    rsShipmentPack = ShipmentPacksFromShipmentItemRS(rsShipmentItem("GUIDShipment").AsGUIDString,
                                                                                     rsShipmentItem("GUIDShipmentOrder").AsGUIDString,
                                                                                     rsShipmentItem("GUIDOrderDetail").AsGUIDString,
                                                                                     False)
                                    Do While rsShipmentPack.EOF = False
                                        WritePackLine(tw, rsShipmentPack)
                                        rsShipmentPack.MoveNext()
                                    Loop
                                    Common.ResetRS(rsShipmentPack)

                                    rsShipmentItem.MoveNext()
                                Loop
                                Common.ResetRS(rsShipmentItem)
                            End If
                        Else
                            ' For PickAndPack shipments without items, only the first row of the
                            ' pack recordset is written, as a single P line ahead of the items.
                            If m_ShipmentStructure.IsEqual(StructureType.PickAndPack, True) Then
                                ' IgnoreItems True returns every non-voided pack of the whole
                                ' shipment, joined through this shipment order and ordered by
                                ' CarrierPackageID.
                                rsShipmentPack = ShipmentPacksFromShipmentOrderRS(rsShipmentOrder("GUIDShipmentOrder").AsGUIDString, True)

                                If Not rsShipmentPack.EOF Then
                                    WritePackLine(tw, rsShipmentPack)
                                End If
                                Common.ResetRS(rsShipmentPack)
                            End If

                            ' The quantity written for these items depends on the order status;
                            ' see the item query below.
                            rsShipmentItem = ShipmentItemsFromACCTivateOrderRS(rsShipmentOrder("GUIDShipmentOrder").AsGUIDString)

                            Do While rsShipmentItem.EOF.IsFalse()
                                WriteItemLine(tw, rsShipmentItem)
                                rsShipmentItem.MoveNext()
                            Loop
                            Common.ResetRS(rsShipmentItem)

                            ' StandardPack writes all of the shipment's packs after the items.
                            ' Other structures, such as NoPack, write no P lines in this branch.
                            If m_ShipmentStructure.IsEqual(StructureType.StandardPack, True) Then
                                rsShipmentPack = ShipmentPacksFromShipmentOrderRS(rsShipmentOrder("GUIDShipmentOrder").AsGUIDString, True)
                                Do While rsShipmentPack.EOF.IsFalse()
                                    WritePackLine(tw, rsShipmentPack)
                                    rsShipmentPack.MoveNext()
                                Loop
                                Common.ResetRS(rsShipmentPack)
                            End If

                        End If

                        rsShipmentOrder.MoveNext()
                    Loop
                    rsShipmentOrder.Close()

                    'the invoices breakpoint was completed
                    ShipmentLoop += 1
                    m_rsShipmentHeader.MoveNext()
                    m_Totals.LineCount = ShipmentLoop
                    RaiseLogEvent("", ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.InformationNote)

                Loop

                'write to the db--this happens ONLY ONCE because the update
                'changes the status and it won't show up again
                Me.UpdateExportedFlags()

            Catch ex As Exception

                ' The exception is swallowed here so that the writer is still closed and the work
                ' file still cleaned up below.
                EDIErrorMessage = ex.SimpleStack
            End Try

            Common.ResetRS(m_rsShipmentHeader)

            'close and rename the tab delimited file only if we created
            If bExportFileStarted Then

                ' The writer is closed before cleanup so that all output is flushed. Cleanup
                ' receives the base ExportPath, without ".wrk", and True as its third argument
                ' only when no error message was captured.
                tw.Close()
                EDIShared.EDIFile_Cleanup(ExportPath, EDIErrorMessage, EDIErrorMessage.IsEmpty())
                ' An error is logged here only when a file had been started. An error raised
                ' before the first shipment just makes the function return False.
                If EDIErrorMessage.IsNotEmpty Then
                    RaiseLogEvent(EDIErrorMessage, ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.ErrorNote)
                End If

            End If

            Return EDIErrorMessage.IsEmpty

        End Function
        ''' <summary>
        ''' Returns the count of non-voided packs as a string for field 20 of the S line. A Nothing
        ''' GUID is sent as DBNull.
        ''' </summary>
        Private Function PackCount(ByVal GUIDShipment As String) As String
            '
            'Returns the number of packs in the shipment
            '
            Try
                Dim cmdPackCount As SqlCommand

                'make SQL query for count of tbShipmentPack
                cmdPackCount = Common.SQLCommand_CreateWithParameters("SELECT COUNT(*) FROM tbShipmentPack WHERE GUIDShipment=@GUIDShipment AND Voided=0", {
                                                                      New SqlParameter("@GUIDShipment", If(CObj(GUIDShipment), DBNull.Value))
                                                                      })
                Return Common.CStr2(m_Session.Connections.ReturnValue(cmdPackCount))

            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Returns one row per shipment order, ordered by OrderNumber, with InvoiceNumber taken
        ''' from the order's most recently created invoice. With IgnoreItems, the pack code, store,
        ''' weight and pack count cover every non-voided pack of the shipment, so every order of
        ''' that shipment repeats the same figures. Otherwise the wp derived table counts DISTINCT
        ''' (order, PackNumber, Weight) rows: items in packs 1 (10 lb) and 2 (12 lb) give
        ''' NumberOfPacks 2 and OrderWeight 22, even when pack 1 holds several items.
        ''' </summary>
        Private Function ShipmentOrdersFromShipmentRS(ByVal GUIDShipment As String,
                                                      ByVal IgnoreItems As Boolean) As Recordset
            Try
                Dim cmdShipOrder As Command
                'make SQL query
                Dim sSQL As String
                sSQL = "SELECT " +
                           "so.[GUIDShipmentOrder]," +
                           "so.[GUIDShipment]," +
                           "so.[GUIDOrder]," +
                           "[InvoiceNumber]=(SELECT TOP 1 [InvoiceNumber] FROM [tbInvoice] AS i WHERE i.[GUIDOrder]=o.[GUIDOrder] ORDER BY i.[CreatedDate] DESC)" +
                           If(IgnoreItems, ",[PackagingCode]=(SELECT TOP 1 [PackagingCode] FROM [tbShipmentPack] AS sp WHERE sp.[GUIDShipment]=so.[GUIDShipment] AND sp.[Voided]=0)," +
                               "[StoreLocation]=(SELECT TOP 1 [StoreLocation] FROM [tbShipmentPack] AS sp WHERE sp.[GUIDShipment]=so.[GUIDShipment] AND sp.[Voided]=0)," +
                               "[OrderWeight]=(SELECT SUM([Weight]) FROM [tbShipmentPack] AS sp WHERE sp.[GUIDShipment]=so.[GUIDShipment] AND sp.[Voided]=0)," +
                               "[NumberOfPacks]=(SELECT COUNT(*) FROM [tbShipmentPack] AS sp WHERE sp.[GUIDShipment]=so.[GUIDShipment] AND sp.[Voided]=0)",
                               ",[PackagingCode]=(SELECT TOP 1 [PackagingCode] FROM [tbShipmentPack] AS sp INNER JOIN [tbShipmentItem] AS si ON si.[GUIDShipmentPack]=sp.[GUIDShipmentPack] WHERE si.[GUIDShipmentOrder]=so.[GUIDShipmentOrder] AND sp.[Voided]=0)," +
                               "[StoreLocation]=(SELECT TOP 1 [StoreLocation] FROM [tbShipmentPack] AS sp INNER JOIN [tbShipmentItem] AS si ON si.[GUIDShipmentPack]=sp.[GUIDShipmentPack] WHERE si.[GUIDShipmentOrder]=so.[GUIDShipmentOrder] AND sp.[Voided]=0)," +
                               "[NumberOfPacks]=wp.[NumberOfPacks]," +
                               "[OrderWeight]=wp.[OrderWeight]") +
                           ",o.[OrderNumber]," +
                           "o.[PO]," +
                           "o.[OrderDate]" +
                           If(Common.IsVELVATRA(), ",o.[LocationID]", ",cs.[LocationID]") +
                           ",oex.[GUIDTransactionSet]," +
                           "[PONumber]=o.[PO]," +
                           "[PODate]=o.[OrderDate]," +
                           "o.[Reference]," +
                           "o.[Reference2]," +
                           "o.[JobNumber]" +
                       " FROM [tbShipmentOrder] AS so" +
                       " INNER JOIN [tbShipment] AS s ON s.[GUIDShipment]=so.[GUIDShipment]" +
                       " LEFT OUTER JOIN [tbOrders] AS o ON o.[GUIDOrder]=so.[GUIDOrder]" +
                       If(Common.IsVELVATRA(), "", " LEFT OUTER JOIN [tbCustomerShip] AS cs ON cs.[GUIDLocation]=o.[GUIDLocation]") +
                       " LEFT OUTER JOIN [tbEDIOrdersEx] AS oex ON oex.[GUIDOrder]=o.[GUIDOrder]" +
                       If(IgnoreItems, "", " LEFT JOIN(" +
                             "SELECT z1.[GUIDShipmentOrder],[NumberOfPacks]=COUNT(z1.[PackNumber]),[OrderWeight]=SUM(z1.[Weight]) FROM(" +
                                 "SELECT DISTINCT si.[GUIDShipmentOrder],sp.[PackNumber],sp.[Weight]" +
                                 " FROM [dbo].[tbShipmentPack] sp" +
                                 " LEFT JOIN [dbo].[tbShipmentItem] si ON si.[GUIDShipmentPack]=sp.[GUIDShipmentPack] AND sp.[Voided]=0" +
                             ") AS z1 GROUP BY z1.[GUIDShipmentOrder]) AS wp ON wp.[GUIDShipmentOrder]=so.[GUIDShipmentOrder]") +
                       " WHERE so.[GUIDShipment]=?" +
                       " ORDER BY o.[OrderNumber]"

                ' The single ? placeholder is bound positionally to the shipment GUID.
                cmdShipOrder = New Command()

                With cmdShipOrder
                    .CommandText = sSQL
                    .CommandType = CommandTypeEnum.adCmdText
                    .AppendParameter("GUIDShipment", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDShipment)
                End With

                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmdShipOrder)

            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Shared column list for the pack queries. GrossVolume sums product Volume times
        ''' QtyShipped over the items in each pack, so items of 3 × 0.5 and 2 × 1 give 3.5. With
        ''' IgnoreItems the text is a complete statement with one ? for the shipment-order GUID.
        ''' Otherwise it stops after the FROM clause and the caller appends its own WHERE.
        ''' </summary>
        Private Function ShipmentPackSelectSQL(ByVal IgnoreItems As Boolean, ByVal FromShipmentOrder As Boolean) As String
            Return "SELECT " +
                       "sp.[PackageID]," +
                       "sp.[GUIDShipmentPack]," +
                       "sp.[InnerPack]," +
                       "sp.[OuterPack]," +
                       "sp.[Weight]," +
                       "sp.[StoreLocation]," +
                       "sp.[CarrierPackageID]," +
                       "[GrossVolume]=" +
                           "(SELECT SUM(p.[Volume]*si2.[QtyShipped])" +
                           " FROM [dbo].[tbShipmentPack] sp2" +
                           " LEFT OUTER JOIN [dbo].[tbShipmentItem] si2 ON sp2.[GUIDShipmentPack]=si2.[GUIDShipmentPack]" +
                           " LEFT OUTER JOIN [dbo].[tbOrderDetail] od2 on si2.[GUIDOrderDetail]=od2.[GUIDOrderDetail]" +
                           " LEFT OUTER JOIN [dbo].[tbProduct] p on od2.[GUIDProduct]=p.[GUIDProduct]" +
                           " WHERE sp2.[GUIDShipmentPack]=sp.[GUIDShipmentPack]" +
                           If(IgnoreItems Or FromShipmentOrder, " AND sp2.[Voided]=0", "") +
                           ")" +
                       "FROM [dbo].[tbShipmentPack] AS sp" +
                       If(IgnoreItems, " INNER JOIN [dbo].[tbShipmentOrder] so ON sp.[GUIDShipment]=so.[GUIDShipment]" +
                       " WHERE so.[GUIDShipmentOrder]=? AND sp.[Voided]=0" +
                       " ORDER BY sp.[CarrierPackageID];", "")
        End Function
        ''' <summary>
        ''' GUIDOrder actually carries a shipment-order GUID. Both SQL variants contain exactly one
        ''' ?, which matches the single parameter. CommandTimeout is in seconds, so this allows 10
        ''' minutes.
        ''' </summary>
        Private Function ShipmentPacksFromShipmentOrderRS(ByVal GUIDOrder As String,
                                                     ByVal IgnoreItems As Boolean) As Recordset
            Dim cmdPackage As Command
            Try

                cmdPackage = New Command
                With cmdPackage
                    .CommandText = ShipmentPackSelectSQL(IgnoreItems, True) +
                                   If(IgnoreItems, "",
                                    " WHERE GUIDShipmentPack IN(SELECT GUIDShipmentPack FROM tbShipmentItem AS si INNER JOIN tbShipmentOrder AS so ON so.GUIDShipmentOrder=si.GUIDShipmentOrder WHERE so.GUIDShipmentOrder=?) AND sp.Voided=0 ORDER BY sp.PackNumber")
                    .CommandType = CommandTypeEnum.adCmdText
                    .AppendParameter("GUIDShipmentOrder", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDOrder)
                    .CommandTimeout = 10 * 60
                End With

                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmdPackage)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' ADO binds ? markers by position, so the parameters are appended to match the chosen SQL:
        ''' one shipment-order GUID for the IgnoreItems text, or shipment GUID then order-detail
        ''' GUID for the appended WHERE.
        ''' </summary>
        Private Function ShipmentPacksFromShipmentItemRS(ByVal GUIDShipment As String, ByVal GUIDShipmentOrder As String, ByVal GUIDOrderDetail As String, ByVal IgnoreItems As Boolean) As Recordset
            Dim cmdPackage As Command
            Try

                cmdPackage = New Command
                With cmdPackage
                    .CommandText = ShipmentPackSelectSQL(IgnoreItems, False) +
                                   If(IgnoreItems, "",
                                      " WHERE sp.[GUIDShipmentPack] IN(SELECT si.[GUIDShipmentPack] FROM [dbo].[tbShipmentItem] si LEFT OUTER JOIN [dbo].[tbShipmentPack] sp ON si.[GUIDShipmentPack]=sp.[GUIDShipmentPack] WHERE sp.[GUIDShipment]=? AND si.[GUIDOrderDetail]=?)" +
                                       " AND sp.[Voided]=0" +
                                       " ORDER BY sp.[PackNumber]")
                    If IgnoreItems Then
                        .AppendParameter("GUIDShipmentOrder", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDShipmentOrder)
                    Else
                        .AppendParameter("GUIDShipment", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDShipment)
                        .AppendParameter("GUIDOrderDetail", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDOrderDetail)
                    End If
                    .CommandType = CommandTypeEnum.adCmdText
                End With

                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmdPackage)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Column tail shared by the item queries. It starts with a comma and expects the aliases
        ''' si, od, odx, p and pai. LineNumber prefers the EDI line number. PackWeight is QtyShipped
        ''' times the order-detail weight, falling back to the product weight, with the unit fixed
        ''' at 'LB'; for example, qty 4 with no detail weight and a product weight of 2.5 gives 10.
        ''' </summary>
        Private Function ShipmentItemsSelectList() As String
            Return ",si.[GUIDShipmentOrder]," +
                         "si.[GUIDOrderDetail]," +
                         "[LineNumber]=COALESCE(odx.[LineNumber],si.[LineNumber])," +
                         "si.[QtyShipped]," +
                         "p.[ProductID]," +
                         "[Description]=COALESCE(od.[Description],p.[Description])," +
                         "pai.[UPC]," +
                         "p.[Unit]," +
                         "p.[InnerPackQty]," +
                         "p.[OuterPackQty]," +
                         "[PackWeight]=si.[QtyShipped]*COALESCE(od.[Weight],p.[Weight])," +
                         "[PackWeightUnit]='LB'," +
                         "p.[Length]," +
                         "p.[Height]," +
                         "p.[Width]," +
                         "p.[Volume]," +
                         "od.[Price]," +
                         "odx.[BuyerProductID]," +
                         "od.[Reference]"

        End Function
        ''' <summary>
        ''' The inner query sums QtyShipped over non-voided packs per order detail and line number
        ''' before the joins. An item shipped as 6 in one pack and 4 in another therefore becomes
        ''' one row with QtyShipped 10.
        ''' </summary>
        Private Function ShipmentItemsFromShipmentOrderRS(ByVal GUIDShipmentOrder As String) As Recordset
            Dim cmdItem As Command
            Try

                cmdItem = New Command
                With cmdItem
                    .CommandText = "SELECT si.[GUIDShipment]" +
                                       ShipmentItemsSelectList() +
                                   "FROM (" +
                                       "SELECT sp.[GUIDShipment],[GUIDShipmentOrder],[GUIDOrderDetail],[QtyShipped]=SUM(si.[QtyShipped]),[LineNumber]" +
                                       " FROM [dbo].[tbShipmentItem] AS si" +
                                       " LEFT OUTER JOIN [dbo].[tbShipmentPack] AS sp ON si.[GUIDShipmentPack]=sp.[GUIDShipmentPack]" +
                                       " WHERE [GUIDShipmentOrder]=? AND sp.[Voided]=0" +
                                       " GROUP BY sp.[GUIDShipment],[GUIDShipmentOrder],[GUIDOrderDetail],[LineNumber]" +
                                   ") AS si" +
                                   " LEFT OUTER JOIN [dbo].[tbOrderDetail] AS od ON od.[GUIDOrderDetail]=si.[GUIDOrderDetail]" +
                                   " LEFT OUTER JOIN [dbo].[tbEDIOrderDetailEx] AS odx ON odx.[GUIDOrderDetail]=si.[GUIDOrderDetail]" +
                                   " LEFT OUTER JOIN [dbo].[tbProduct] AS p ON p.[GUIDProduct]=od.[GUIDProduct]" +
                                   " LEFT JOIN [dbo].[ProductAltID] AS pai ON pai.[GUIDProduct]=p.[GUIDProduct]" +
                                   " ORDER BY COALESCE(odx.[LineNumber],si.[LineNumber]),si.[LineNumber];"

                    .CommandType = CommandTypeEnum.adCmdText
                    .AppendParameter("GUIDShipmentOrder", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDShipmentOrder)
                End With

                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmdItem)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Returns unaggregated shipment item rows for one pack, limited to one shipment order and
        ''' ordered by the effective line number.
        ''' </summary>
        Private Function ShipmentItemsFromShipmentPackRS(ByVal GUIDShipmentPack As String, ByVal GUIDShipmentOrder As String) As Recordset
            Dim cmdItem As Command
            Try
                cmdItem = New Command
                With cmdItem
                    .CommandText = "SELECT si.[GUIDShipmentItem],si.[GUIDShipmentPack]" +
                                       ShipmentItemsSelectList() +
                                   " FROM [dbo].[tbShipmentItem] AS si" +
                                   " LEFT OUTER JOIN [dbo].[tbOrderDetail] AS od ON od.[GUIDOrderDetail]=si.[GUIDOrderDetail]" +
                                   " LEFT OUTER JOIN [dbo].[tbEDIOrderDetailEx] AS odx ON odx.[GUIDOrderDetail]=si.[GUIDOrderDetail]" +
                                   " LEFT OUTER JOIN [dbo].[tbProduct] AS p ON p.[GUIDProduct]=od.[GUIDProduct]" +
                                   " LEFT JOIN [dbo].[ProductAltID] AS pai ON pai.[GUIDProduct]=p.[GUIDProduct]" +
                                   " WHERE si.[GUIDShipmentPack]=? AND si.[GUIDShipmentOrder]=?" +
                                   " ORDER BY COALESCE(odx.[LineNumber],si.[LineNumber]);"
                    .CommandType = CommandTypeEnum.adCmdText
                    .AppendParameter("GUIDShipmentPack", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDShipmentPack)
                    .AppendParameter("GUIDShipmentOrder", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDShipmentOrder)
                End With

                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmdItem)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Builds item rows from order detail rather than from shipment items, for shipments that
        ''' have no packed items. Order status is read over the ADO.NET connection. New Guid throws
        ''' on a string that is not a GUID, and that exception is rethrown.
        ''' </summary>
        Private Function ShipmentItemsFromACCTivateOrderRS(ByVal GUIDShipmentOrder As String) As Recordset
            Dim cmdItem As Command
            Try
                Dim OrderStatus As String = ""
                Dim sSQL As String = "SELECT o.OrderStatus FROM tbOrders AS o INNER JOIN tbShipmentOrder AS so ON so.GUIDOrder=o.GUIDOrder WHERE so.GUIDShipmentOrder=@GUIDSO"
                Using cmdGOS As SqlCommand = Common.SQLCommand_CreateWithParameters(sSQL, {New SqlParameter("@GUIDSO", New Guid(GUIDShipmentOrder))})
                    cmdGOS.Connection = m_EDI.Session.Connections.ConnectionADODotNet
                    OrderStatus = Common.CStr2(cmdGOS.ExecuteScalar())
                End Using
                Dim QtyField As String = ""
                ' QtyField is always one of two fixed column names, which are concatenated into
                ' both the select list and the >0 filter below.
                Select Case OrderStatus
                    Case "S"
                        ' shipment
                        QtyField = "QtyScheduled"
                    Case "K", "C"
                        ' invoice
                        QtyField = "QtyShipped"
                    Case Else
                        ' unknown, just assume scheduled...
                        QtyField = "QtyScheduled"
                End Select

                cmdItem = New Command

                With cmdItem
                    .CommandText = "SELECT so.GUIDShipmentOrder,od.GUIDOrderDetail,[LineNumber]=COALESCE(odx.LineNumber,od.LineNumber),[QtyShipped]=od." + QtyField + ",p.ProductID,COALESCE(od.Description,p.Description) AS Description,pai.UPC,p.Unit,p.InnerPackQty,p.OuterPackQty,NULL as PackWeight,'LB' as PackWeightUnit,p.Length,p.Height,p.Width,p.Volume,od.Price,odx.BuyerProductID,od.Reference " +
                                   "FROM [dbo].[tbShipmentOrder] AS so " +
                                   "INNER JOIN [dbo].[tbOrderDetail] AS od ON od.GUIDOrder=so.GUIDOrder " +
                                   "LEFT OUTER JOIN [dbo].[tbEDIOrderDetailEx] AS odx ON odx.GUIDOrderDetail=od.GUIDOrderDetail " +
                                   "LEFT OUTER JOIN [dbo].[tbProduct] AS p ON p.GUIDProduct=od.GUIDProduct " +
                                   "LEFT JOIN [dbo].[ProductAltID] AS pai ON pai.[GUIDProduct]=p.[GUIDProduct] " +
                                   "WHERE so.GUIDShipmentOrder=? AND od.ComponentLevel=0 AND od.LineType IN('P','N','D','S') AND od." + QtyField + ">0 " +
                                   "ORDER BY od.LineNumber"
                    .CommandType = CommandTypeEnum.adCmdText
                    .AppendParameter("GUIDShipmentOrder", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDShipmentOrder)
                End With

                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmdItem)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Returns lots of the order detail that are not yet tied to an invoice detail and have a
        ''' non-zero quantity, ordered by lot number.
        ''' </summary>
        Private Function ShipmentLotsFromShipmentItemRS(ByVal GUIDOrderDetail As String) As Recordset
            Dim cmdLot As Command
            Try
                cmdLot = New Command()
                With cmdLot
                    .CommandText = "SELECT ls.Number AS LotNumber,odl.Quantity,ls.ExpirationDate,ls.Reference,ls.Specification,odl.Weight,odl.Length " +
                                   "FROM tbOrderDetailLot AS odl " +
                                   "INNER JOIN tbINVLotSerial AS ls ON ls.GUIDINVLotSerial=odl.GUIDINVLotSerial " +
                                   "WHERE odl.GUIDInvoiceDetail IS NULL AND odl.GUIDOrderDetail=? AND odl.Quantity<>0 " +
                                   "ORDER BY ls.Number"
                    .AppendParameter("GUIDOrderDetail", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDOrderDetail)
                    .CommandType = CommandTypeEnum.adCmdText
                End With

                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmdLot)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Only the NotSubmitted and SubmitDate selection methods mark shipments as exported; other
        ''' methods leave the flags untouched. CONVERT style 112 followed by CAST stores today's
        ''' date with no time part.
        ''' </summary>
        Private Sub UpdateExportedFlags()
            Try
                Dim Update As Boolean = (m_Totals.Box.SelectionMethod.IsIn(SelectionType.NotSubmitted, SelectionType.SubmitDate))
                If Update Then
                    Dim cmdMarkExported As New Command
                    cmdMarkExported.CommandText = "UPDATE [dbo].[tbShipment] SET [Exported856]=1,[Exported856Date]=CAST(CONVERT(VARCHAR(15),GETDATE(),112) AS DATETIME) WHERE [GUIDShipment]=?"
                    cmdMarkExported.ActiveConnection = m_Session.Connections.ConnectionADODB
                    cmdMarkExported.Parameters.Append(cmdMarkExported.CreateParameter("GUIDShipment", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput))
                    ' One prepared command is executed once per shipment, with the GUID supplied
                    ' through the parameter array.
                    cmdMarkExported.Prepared = True
                    Using t As Transaction = m_Session.Connections.BeginTransaction()
                        ' The BOF/EOF guard skips MoveFirst on an empty recordset. Commit is
                        ' reached only after every shipment row has been updated.
                        If Not (m_rsShipmentHeader.BOF AndAlso m_rsShipmentHeader.EOF) Then m_rsShipmentHeader.MoveFirst()
                        While m_rsShipmentHeader.EOF.IsFalse()
                            cmdMarkExported.Execute(, {m_rsShipmentHeader("GUIDShipment").Value}, 129)
                            m_rsShipmentHeader.MoveNext()
                            m_Totals.LineCount += 1
                            RaiseLogEvent("", ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.InformationNote)
                        End While
                        t.Commit()
                    End Using
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Writes the 43-field S record; VB's sLine(42) allocates indexes 0 through 42, so the join
        ''' yields 42 tabs. Unused positions are set to "" explicitly so that every field keeps its
        ''' column.
        ''' </summary>
        Private Sub WriteShipmentLine(ByVal textWriter As StreamWriter, ByVal rsShipmentHeader As Recordset, ByVal ShipmentStructure As String, ByVal SystemRow As DataRow)
            Dim sLine(42) As String
            Dim BOLNumbers As String

            sLine(0) = "S"
            ' The record code depends only on whether the structure equals StandardPack; any other
            ' structure gets the second code.
            If ShipmentStructure = StructureType.StandardPack Then
                sLine(1) = "856SOIP"        'hard coded for custom
            Else
                sLine(1) = "856SOPI"
            End If
            sLine(2) = rsShipmentHeader("ShipmentNumber").AsString()
            sLine(3) = rsShipmentHeader("SCACCode").AsString()
            sLine(4) = rsShipmentHeader("CarrierReference").AsString()

            BOLNumbers = ""
            ' BillOfLading is read from m_rsShipmentHeader rather than from the parameter. If it
            ' is empty, the carrier package ID of the first non-voided pack takes its place.
            If m_rsShipmentHeader.EOF.IsFalse() Then
                BOLNumbers = m_rsShipmentHeader("BillOfLading").AsString()
            End If
            If BOLNumbers.IsEmpty() Then
                BOLNumbers = CarrierPackageID()
            End If
            sLine(5) = BOLNumbers
            sLine(6) = rsShipmentHeader("ScheduledDeliveryDate").AsEDIDateString()
            sLine(7) = rsShipmentHeader("ShipmentDate").AsEDIDateString()
            sLine(8) = rsShipmentHeader("ShipToAddress1").AsString()
            sLine(9) = rsShipmentHeader("ShipToAddress2").AsString()
            sLine(10) = rsShipmentHeader("ShipToAddress3").AsString()
            sLine(11) = rsShipmentHeader("ShipToCity").AsString()
            sLine(12) = rsShipmentHeader("ShipToState").AsString()
            sLine(13) = rsShipmentHeader("ShipToZip").AsString()
            sLine(14) = ""
            sLine(15) = rsShipmentHeader("Routing").AsString()
            sLine(16) = ""
            sLine(17) = rsShipmentHeader("PackagingCode").AsString()
            sLine(18) = rsShipmentHeader("GrossWeight").AsString()
            sLine(19) = rsShipmentHeader("GrossWeightUnit").AsString()
            sLine(20) = Me.PackCount(rsShipmentHeader("GUIDShipment").AsGUIDString())

            sLine(21) = ""
            sLine(22) = ""
            sLine(23) = SystemRow.AsString("Name")
            sLine(24) = SystemRow.AsString("Address1")
            sLine(25) = SystemRow.AsString("Address2")
            sLine(26) = SystemRow.AsString("City")
            sLine(27) = SystemRow.AsString("State")
            sLine(28) = SystemRow.AsString("Zip")
            sLine(29) = ""

            sLine(30) = m_Partner.OurID
            sLine(31) = ""
            sLine(32) = rsShipmentHeader("TransportationType").AsString()
            sLine(33) = ""
            sLine(34) = ""
            sLine(35) = ""
            sLine(36) = rsShipmentHeader("ShipToLocation").AsString()
            sLine(37) = ""
            sLine(38) = "B"
            sLine(39) = rsShipmentHeader("ShipmentDate").AsEDITimeString(True)
            ' Field 40 is the export run date in yyyyMMdd, independent of the shipment date.
            sLine(40) = System.DateTime.Today.ToString("yyyyMMdd")
            sLine(41) = rsShipmentHeader("Carrier").AsString()
            sLine(42) = rsShipmentHeader("CarrierService").AsString()

            textWriter.WriteLine(Join(sLine, vbTab).EDIStripNewlines)
        End Sub
        ''' <summary>
        ''' Writes the 22-field O record. The additional-information recordset is fetched once per
        ''' order, read three times by ID, then reset.
        ''' </summary>
        Private Sub WriteOrderLine(ByVal textWriter As StreamWriter, ByVal rsShipmentOrder As Recordset)
            Dim sLine(21) As String
            Dim rsAdditionalInfo As Recordset = AdditionalInfoRS(rsShipmentOrder("GUIDOrder").Value)

            sLine(0) = "O"
            sLine(1) = m_Partner.PartnerID

            sLine(2) = rsShipmentOrder("PONumber").AsString()
            sLine(3) = rsShipmentOrder("PODate").AsEDIDateString()
            sLine(4) = rsShipmentOrder("InvoiceNumber").AsString()

            ' OrderWeight, StoreLocation, PackagingCode and NumberOfPacks are the aliases computed
            ' in ShipmentOrdersFromShipmentRS, so any rename there must follow here. StoreLocation
            ' fills both fields 6 and 14.
            sLine(5) = rsShipmentOrder("OrderWeight").AsString()
            sLine(6) = rsShipmentOrder("StoreLocation").AsString()
            sLine(7) = ""
            sLine(8) = ""
            sLine(9) = AdditionalInfoItem(rsAdditionalInfo, "Department Number")
            sLine(10) = ""
            sLine(11) = rsShipmentOrder("PackagingCode").AsString()
            sLine(12) = rsShipmentOrder("NumberOfPacks").AsString()

            sLine(13) = ""
            sLine(14) = rsShipmentOrder("StoreLocation").AsString()
            sLine(15) = ""
            ' A null OrderNumber becomes "" here instead of going through AsString.
            sLine(16) = Common.DefaultIfNull(rsShipmentOrder("OrderNumber").Value, "")
            sLine(17) = AdditionalInfoItem(rsAdditionalInfo, "Merchandise Type Code")
            sLine(18) = AdditionalInfoItem(rsAdditionalInfo, "Product Group")
            sLine(19) = rsShipmentOrder("Reference").AsString()
            sLine(20) = rsShipmentOrder("Reference2").AsString()
            sLine(21) = rsShipmentOrder("JobNumber").AsString()

            Common.ResetRS(rsAdditionalInfo)

            textWriter.WriteLine(Join(sLine, vbTab).EDIStripNewlines())
        End Sub
        ''' <summary>
        ''' Writes the 16-field P record. PackageID is prefixed with "00" only when m_IncludeSSCCAI
        ''' is set.
        ''' </summary>
        Private Sub WritePackLine(ByVal textWriter As StreamWriter, ByVal rsShipmentPack As Recordset)
            Dim sLine(15) As String

            sLine(0) = "P"
            sLine(1) = If(m_IncludeSSCCAI, "00", "") & rsShipmentPack("PackageID").AsString()
            sLine(2) = ""
            sLine(3) = rsShipmentPack("OuterPack").AsString()
            sLine(4) = ""
            sLine(5) = ""
            sLine(6) = ""
            sLine(7) = rsShipmentPack("Weight").AsString()
            sLine(8) = rsShipmentPack("InnerPack").AsString()
            sLine(9) = "Each"
            sLine(10) = ""
            sLine(11) = ""
            sLine(12) = rsShipmentPack("StoreLocation").AsString()
            sLine(13) = rsShipmentPack("CarrierPackageID").AsString()
            sLine(14) = rsShipmentPack("GrossVolume").AsString()
            sLine(15) = ""

            textWriter.WriteLine(Join(sLine, vbTab).EDIStripNewlines())
        End Sub
        Private Sub WriteItemLine(ByVal textWriter As StreamWriter, ByVal rsShipmentItem As Recordset)
            Dim sLine(22) As String

            sLine(0) = "I"
            sLine(1) = rsShipmentItem("ProductID").AsString()
            sLine(2) = rsShipmentItem("BuyerProductID").AsString()
            sLine(3) = rsShipmentItem("UPC").AsString()
            sLine(4) = rsShipmentItem("Description").AsString().EDIStripNewlines()
            sLine(5) = rsShipmentItem("QtyShipped").AsString()
            sLine(6) = rsShipmentItem("Unit").AsString()
            sLine(7) = rsShipmentItem("QtyShipped").AsString()
            sLine(8) = ""
            sLine(9) = ""
            sLine(10) = rsShipmentItem("OuterPackQty").AsString()
            sLine(11) = rsShipmentItem("LineNumber").AsString()
            sLine(12) = ""
            ' A missing or zero Volume leaves field 13 blank; any other value is formatted to 4
            ' decimals.
            If IsDBNull(rsShipmentItem("Volume").Value) OrElse Common.CDec2(rsShipmentItem("Volume").Value) = 0 Then
                sLine(13) = ""
            Else
                sLine(13) = rsShipmentItem("Volume").AsEDIDecimalString(4)
            End If
            sLine(14) = ""
            sLine(15) = rsShipmentItem("PackWeight").AsEDIDecimalString(4)
            ' Field 16 is the run date, as in field 40 of the S line.
            sLine(16) = System.DateTime.Today.ToString("yyyyMMdd")
            sLine(17) = ""
            sLine(18) = rsShipmentItem("Price").AsString()
            sLine(19) = Common.DefaultIfNull(rsShipmentItem("Reference").Value, "")
            sLine(20) = rsShipmentItem("Length").AsEDINumberString()
            sLine(21) = rsShipmentItem("Height").AsEDINumberString()
            sLine(22) = rsShipmentItem("Width").AsEDINumberString()
            textWriter.WriteLine(Join(sLine, vbTab).EDIStripNewlines())

        End Sub
        ''' <summary>
        ''' Writes the 8-field L record from the lot query's aliases.
        ''' </summary>
        Private Sub WriteLotLine(ByVal textWriter As StreamWriter, ByVal rsLot As Recordset)
            Dim sLine(7) As String

            sLine(0) = "L"
            sLine(1) = rsLot("LotNumber").AsString()
            sLine(2) = rsLot("Quantity").AsEDINumberString()
            sLine(3) = rsLot("ExpirationDate").AsEDIDateString()
            sLine(4) = rsLot("Reference").AsString()
            sLine(5) = rsLot("Specification").AsString()
            sLine(6) = rsLot("Weight").AsEDINumberString()
            sLine(7) = rsLot("Length").AsEDINumberString()

            textWriter.WriteLine(Join(sLine, vbTab).EDIStripNewlines())

        End Sub

        ''' <summary>
        ''' String codes compared against m_ShipmentStructure in the export loop and in
        ''' WriteShipmentLine. NoPack is not tested directly; it simply falls into the
        ''' non-PickAndPack and non-StandardPack paths.
        ''' </summary>
        Public NotInheritable Class StructureType
            Public Const PickAndPack As String = "0001"
            Public Const StandardPack As String = "0002"
            Public Const NoPack As String = "0004"
        End Class
    End Class
End Namespace
