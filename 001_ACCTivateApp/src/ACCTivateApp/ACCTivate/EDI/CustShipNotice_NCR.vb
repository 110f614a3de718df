' Exports the selected customer shipments as X12 856 ship notices in the NCR layout and logs the
' result. ProcessMailBox accepts only mailboxes whose format is NCR_X12, then hands off to
' ProcessFile, which defers to the base class and logs a success or failure note.
' ExportSelectedShipNotices walks the shared header recordset m_rsShipmentHeader and loads each
' shipment's shipped order lines into m_rsShipmentDetail. It writes one 856 transaction per line
' through the three Write helpers, which read the current rows of both shared recordsets instead
' of taking parameters. Output goes to a work file that replaces the target file only after the
' functional group is closed.
Option Strict On
Imports ACCTivateApp.ACCTivate.Extensions
Imports ACCTivateApp.ACCTivate.EDI.EDIExtensions
Imports ACCTivateApp.ACCTivate.DataExchange.Log

Namespace ACCTivateApp.ACCTivate.EDI
    '
    Friend Class CustShipNotice_NCR
        Inherits CustShipNotice
        '
        Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
            MyBase.New(User, EDIShared)
        End Sub
        '
        Public Overrides Function ProcessMailBox(ByVal Totals As Summary) As Boolean
            ' The base check runs first. A mailbox in any format other than NCR_X12 is rejected
            ' here even when the base class accepted it.
            If Not MyBase.ProcessMailBox(Totals) Then
                Return False
            ElseIf Totals.Box.FileFormat <> FileFormatType.NCR_X12 Then
                Return False
            Else
                ' Passes an empty name and no Totals; this method returns whatever ProcessFile
                ' returns.
                Return ProcessFile("", Nothing)
            End If
        End Function
        '
        Public Overrides Function ProcessFile(ByVal FullName As String, Optional ByVal Totals As Summary = Nothing) As Boolean
            ' A base failure logs a Failure note and returns False. Otherwise a Success note is
            ' logged and True is returned whether or not m_Totals.WriteToDatabase is set.
            If Not MyBase.ProcessFile(FullName, Totals) Then
                RaiseLogEvent(ProcessingResult.Failure, EntryType.InformationNote)
                Return False
            ElseIf Not m_Totals.WriteToDatabase Then
                RaiseLogEvent(ProcessingResult.Success, EntryType.InformationNote)
                Return True
            Else
                RaiseLogEvent(ProcessingResult.Success, EntryType.InformationNote)
                Return True
            End If
        End Function
        '
        Protected Overrides Function ExportSelectedShipNotices(ByVal ExportPath As String) As Boolean
            'In this format, we need to also split up the shipments into lines.
            Dim fex As Exception = Nothing
            ' One prepared command is built once and executed for each written shipment. Each
            ' execution binds that shipment's GUID to the single parameter.
            Dim cmdExported As New ADODB.Command
            With cmdExported
                ' CONVERT with style 112 gives the date as yyyymmdd text, so casting it back
                ' stores today's date with a midnight time.
                .CommandText = "UPDATE tbShipment SET Exported856=1,Exported856Date=CAST(CONVERT(varchar(15),GETDATE(),112) AS datetime) WHERE GUIDShipment=?"
                .ActiveConnection = m_Session.Connections.ConnectionADODB
                .AppendParameter("GUIDShipment", ADODB.DataTypeEnum.adGUID)
                .Prepared = True
            End With
            '
            Dim objX12 As X12
            Dim SomethingWritten As Boolean
            ' Builds the interchange envelope at version 3020 from the partner and transaction
            ' settings. The control number is drawn from the per-partner "ICN" serial.
            objX12 = New X12(m_Transaction.OurAppCode, m_Transaction.PartnerAppCode, InterchangeControlVersion.Version_3020)
            With objX12
                .SenderIIDQualifier = m_Partner.OurIDQualifier
                .SenderID = m_Partner.OurID
                .SenderAppCode = m_Transaction.OurAppCode
                .ReceiverIIDQualifier = m_Partner.PartnerIDQualifier
                .ReceiverID = m_Partner.PartnerID
                .ReceiverAppCode = m_Transaction.PartnerAppCode
                .UsageIndicator = m_Transaction.UsageIndicator
                .InterchangeControlNumber = EDIShared.GetNextSerialNumber(m_Session, "ICN", m_Partner.GUIDPartnerAsString)
            End With
            '
            SomethingWritten = False
            ' The counters are reset before the loop. TotalLines is taken from the header row
            ' count so progress can be measured against it.
            m_Totals.ItemCount = 0
            m_Totals.LineNumber = 0
            m_Totals.TotalLines = m_rsShipmentHeader.RecordCount
            '
            'now process one shipment at a time
            Try
            While m_rsShipmentHeader.EOF = False
                Try
                    ' If fetching the detail lines throws, the exception is kept and the loop
                    ' stops. Shipments already written are still finalized below, and the error is
                    ' logged afterwards.
                    m_rsShipmentDetail = ShipmentDetailsRS(m_rsShipmentHeader.Fields("GUIDShipment").AsGUIDString)
                Catch ex As Exception
                    fex = ex 'keep the crash.
                    Exit While
                End Try
                If m_rsShipmentDetail.HasRecords() Then
                    While Not m_rsShipmentDetail.EOF
                        ' The work file and the "SH" group are opened only when the first shipped
                        ' line appears. If no line is found, no file is created and any existing
                        ' export is left untouched.
                        If Not SomethingWritten Then
                            objX12.OpenX12File(ExportPath & ".wrk", False, "*", "~")
                            objX12.StartGroup("SH")
                            SomethingWritten = True
                        End If
                        ' Each detail row becomes its own complete transaction, from BSN through
                        ' CTT. For example, a shipment with three shipped lines produces three 856
                        ' transactions, each ending with a CTT count of 1.
                        WriteShipmentBegin(objX12)
                        WriteShipmentDetail(objX12)
                        WriteShipmentSummary(objX12, 1)
                        m_rsShipmentDetail.MoveNext()
                    End While
                    ' Shipments are marked exported only for first-time selections (NotSubmitted
                    ' or SubmitDate), so resubmissions by date or number leave the flags
                    ' unchanged.
                    If m_Totals.Box.SelectionMethod.IsIn(SelectionType.NotSubmitted, SelectionType.SubmitDate) Then
                        cmdExported.Execute(, New Object() {m_rsShipmentHeader.Fields("GUIDShipment").Value}, ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    End If
                    '
                    m_Totals.ItemCount += 1 'that is, shipments.
                    ' FirstID is set only once, and LastID is overwritten on every shipment, so
                    ' together they span the first and last shipments written.
                    If m_Totals.FirstID.IsEmpty Then m_Totals.FirstID = m_rsShipmentHeader.Fields("ShipmentNumber").AsString(-1)
                    m_Totals.LastID = m_rsShipmentHeader.Fields("ShipmentNumber").AsString(-1)
                    '
                Else
                    ' A shipment with no shipped lines is logged as an error. It is not marked
                    ' exported and not added to ItemCount, but it still counts in LineCount below.
                    RaiseLogEvent("No shipment items found in shipment number " & m_rsShipmentHeader.Fields("ShipmentNumber").AsString(-1), EntryType.ErrorNote)
                End If
                Common.ResetRS(m_rsShipmentDetail) 'next shipment
                m_rsShipmentHeader.MoveNext()
                m_Totals.LineCount += 1
                RaiseLogEvent("", EntryType.InformationNote)
            End While
            Catch
                ' A write that throws leaves the work file closed.
                objX12.CloseX12File()
                Throw
            End Try
            ' Closing happens only if the file was opened, so the group is never ended on an
            ' unopened file.
            If SomethingWritten Then
                objX12.EndGroup()
                objX12.CloseX12File()
                Try
                    Kill(ExportPath)
                Catch ex As Exception
                    'the file may not exist yet.
                Finally
                    ' The rename sits in Finally, so the work file takes the export's name whether
                    ' or not the old file existed to be deleted.
                    Rename(ExportPath & ".wrk", ExportPath)
                End Try
            End If
            Common.ResetRS(m_rsShipmentHeader) 'file done
            '
            If fex IsNot Nothing Then
                ErrorLog.MsgLog(fex.Message, fex)
                RaiseLogEvent(fex.SimpleStack, EntryType.ErrorNote)
            End If
            Return True
        End Function
        '
        Private Function ShipmentDetailsRS(ByVal GUIDShipment As String) As ADODB.Recordset
            Dim rsx As ADODB.Recordset = Nothing
            Try
                Dim CmdTemp As New ADODB.Command
                'only get lines that were actually shipped, that is, lines with Qtys.
                With CmdTemp
                    .CommandText = "SELECT t4.PO,t4.SpecialInstructions,t1.LineNumber,t1.ProductID,t1.QtyShipped,t1.Unit " &
                    "FROM tbOrderDetail t1 " &
                    "LEFT OUTER JOIN tbShipmentOrder t2 ON t2.GUIDOrder=t1.GUIDOrder " &
                    "LEFT OUTER JOIN tbOrders t4 ON t4.GUIDOrder=t1.GUIDOrder " &
                    "WHERE t2.GUIDShipment=? AND t1.QtyShipped>0"
                    .CommandType = ADODB.CommandTypeEnum.adCmdText
                    .AppendParameter("GUIDShipment", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDShipment)
                    .ActiveConnection = m_Session.Connections.ConnectionADODB
                End With
                rsx = m_Session.Connections.ReturnDisconnectedReadonlyRS(CmdTemp)
            Catch ex As Exception
                Throw
            End Try
            Return rsx
        End Function
        '
        Private Function WriteShipmentBegin(ByVal objx12 As X12) As Boolean
            With objx12
                .StartTransaction(TransactionType.EDI856)
                ' BSN uses purpose code "00" with the shipment number, and the shipment date and
                ' time formatted by the NCR helpers.
                .WriteLine({"BSN", "00", m_rsShipmentHeader.Fields("ShipmentNumber").AsString(40), m_rsShipmentHeader.Fields("ShipmentDate").AsNCRDate(True), m_rsShipmentHeader.Fields("ShipmentDate").AsNCRTime(True)})
                '
                .WriteLine({"HL", "1", "", "S"})
                .WriteLine({"TD5", "", "2", m_rsShipmentHeader.Fields("SCACCode").AsString(17), "", m_rsShipmentHeader.Fields("Routing").AsString(35)}) 'the carrier transmission code is 'Routing'.
                .WriteLine({"REF", "BM", m_rsShipmentHeader.Fields("CarrierPackageID").AsString(30)})
                '
                .WriteLine({"N1", "ST", m_rsShipmentHeader.Fields("ShipToAddress1").AsString(35)})
                If m_rsShipmentHeader.Fields("ShipToAddress2").AsString(-1).VBLeft(35).IsNotEmpty Or m_rsShipmentHeader.Fields("ShipToAddress3").AsString(-1).VBLeft(35).IsNotEmpty _
                Then .WriteLine({"N2", m_rsShipmentHeader.Fields("ShipToAddress2").AsString(35), m_rsShipmentHeader.Fields("ShipToAddress3").AsString(35)})
                If m_rsShipmentHeader.Fields("ShipToAddress4").AsString(-1).VBLeft(35).IsNotEmpty Then
                    .WriteLine({"N3", m_rsShipmentHeader.Fields("ShipToAddress4").AsString(35)})
                End If
                ' N4 ends with the "DC" qualifier, followed by the value keyed "DC" inside the
                ' detail row's SpecialInstructions.
                .WriteLine({"N4", m_rsShipmentHeader.Fields("ShipToCity").AsString(19), m_rsShipmentHeader.Fields("ShipToState").AsString(2), m_rsShipmentHeader.Fields("ShipToZip").AsString(9), m_rsShipmentHeader.Fields("ShipToCountry").AsString(2), "DC", m_rsShipmentDetail.Fields("SpecialInstructions").AsString(-1).EDIKeyedItem("DC")})
                '
            End With
            Return True
        End Function
        '
        Private Function WriteShipmentDetail(ByVal objx12 As X12) As Boolean
            With objx12
                .WriteLine({"HL", "2", "1", "O"})
                .WriteLine({"PRF", m_rsShipmentDetail.Fields("PO").AsString(14)})
                .WriteLine({"HL", "3", "2", "I"})
                ' The same ProductID is sent under both the VP and RP qualifiers.
                .WriteLine({"LIN", m_rsShipmentDetail.Fields("LineNumber").AsString(11), "VP", m_rsShipmentDetail.Fields("ProductID").AsString(30), "RP", m_rsShipmentDetail.Fields("ProductID").AsString(30)})
                .WriteLine({"SN1", "", m_rsShipmentDetail.Fields("QtyShipped").AsNCRDecimal(10), m_rsShipmentDetail.Fields("Unit").AsString(2)})
                '
                Dim KeyedValue As String = m_rsShipmentDetail.Fields("SpecialInstructions").AsString(-1).EDIKeyedItem("SI")
                If Not KeyedValue.IsEmpty Then .WriteLine({"REF", "SI", KeyedValue})
                KeyedValue = m_rsShipmentDetail.Fields("SpecialInstructions").AsString(-1).EDIKeyedItem("IL")
                If Not KeyedValue.IsEmpty Then .WriteLine({"REF", "IL", KeyedValue})
            End With
            Return True
        End Function
        '
        Private Function WriteShipmentSummary(ByVal objx12 As X12, ByVal nlines As Integer) As Boolean
            With objx12
                .WriteLine({"CTT", CStr(nlines)})
                .EndTransaction()
            End With
            Return True
        End Function
        '
    End Class
    '
End Namespace
