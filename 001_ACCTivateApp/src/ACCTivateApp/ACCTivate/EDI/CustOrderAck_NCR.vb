' Builds an X12 855 acknowledgement file for NCR-format mailboxes on top of the shared
' CustOrderAck flow. ExportSelectedOrders walks the inherited header recordset, loads each order's
' lines through PODetailRS, and writes every detail line as its own 855 transaction via
' ExportPOBegin, ExportPODetail and ExportPOSummary. First-time selections are stamped as exported
' in tbEDIOrdersEx as each order is written.
Option Explicit On
Imports ADODB

Imports ACCTivateApp.Extensions
Imports ACCTivateApp.ACCTivate.EDI.EDIExtensions
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate.EDI
  Friend Class CustOrderAck_NCR
    Inherits CustOrderAck

    Public Sub New(User As User, EDIShared As EDIShared)
      MyBase.New(User, EDIShared)
    End Sub

    ''' <summary>
    ''' Continues only when the base check passes and the box format is NCR; it then calls
    ''' ProcessFile with an empty name and returns False in every path.
    ''' </summary>
    Public Overrides Function ProcessMailBox(Totals As Summary) As Boolean
      If Not MyBase.ProcessMailBox(Totals) Then Return False
      If Totals.Box.FileFormat.IsNotEqual("NCR", True) Then Return False
      ProcessFile("", Nothing)
      Return False
    End Function

    ''' <summary>
    ''' A False base result logs "failure"; every other path logs "success" and returns True,
    ''' whatever WriteToDatabase holds.
    ''' </summary>
    Public Overrides Function ProcessFile(FullName As String, Optional Totals As Summary = Nothing) As Boolean
      If Not MyBase.ProcessFile(FullName, Totals) Then
        RaiseLogEvent("failure", Log.EntryType.InformationNote)
        Return False
      End If
      If Not m_Totals.WriteToDatabase Then
        RaiseLogEvent("success", Log.EntryType.InformationNote)
        Return True
      End If
      RaiseLogEvent("success", Log.EntryType.InformationNote)
      Return True
    End Function

    Protected Overrides Function ExportSelectedOrders(ExportPath As String) As Boolean
      Dim X12 As X12
      Dim cmd As New Command
      With cmd
        ' Prepared once and run once per order with that order's GUIDOrder; the date is cut to
        ' midnight by converting GETDATE() to a yyyymmdd string and back.
        .CommandText = "UPDATE tbEDIOrdersEx SET Exported855=1,Exported855Date=CAST(CONVERT(VARCHAR(15),GETDATE(),112) AS DATETIME) WHERE GUIDOrder=?"
        .ActiveConnection = m_Session.Connections.ConnectionADODB
        .AppendParameter("@GUIDOrder", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 40, Nothing, Nothing, Nothing)
        .Prepared = True
      End With

      X12 = New X12(m_Transaction.OurAppCode, m_Transaction.PartnerAppCode, InterchangeControlVersion.Version_3020)
      With X12
        .SenderIIDQualifier = m_Partner.OurIDQualifier
        .SenderID = m_Partner.OurID
        .SenderAppCode = m_Transaction.OurAppCode
        .ReceiverIIDQualifier = m_Partner.PartnerIDQualifier
        .ReceiverID = m_Partner.PartnerID
        .ReceiverAppCode = m_Transaction.PartnerAppCode
        .UsageIndicator = m_Transaction.UsageIndicator
        .InterchangeControlNumber = EDIShared.GetNextSerialNumber(m_Session, "ICN", m_Partner.GUIDPartnerAsString)
      End With
      ' The Finally closes the ".wrk" file even when writing throws, and EDIFile_Cleanup runs on
      ' ExportPath only after a normal finish.
      X12.OpenX12File(ExportPath & ".wrk", False, "*", "~")
      Try
      X12.StartGroup("PR")
      m_Totals.ItemCount = 0
      m_Totals.LineCount = 0
      m_Totals.TotalLines = m_rsPOHeader.RecordCount
      While Not m_rsPOHeader.EOF
        m_rsPODetail = PODetailRS()
        While Not m_rsPODetail.EOF
          ExportPOBegin(X12)
          ExportPODetail(X12)
          ' The CTT count is always 1 because each transaction holds one PO1 line, so an order
          ' with three lines yields three 855 transactions.
          ExportPOSummary(X12, 1)
          m_Totals.LineCount += 1
          m_rsPODetail.MoveNext()
        End While
        ' Resubmissions rewrite the file without touching Exported855 or its date.
        If Common.IsIn(m_Totals.Box.SelectionMethod(), SelectionType.NotSubmitted, SelectionType.SubmitDate) Then
          cmd.Execute(, {m_rsPOHeader!GUIDOrder.Value}, ExecuteOptionEnum.adExecuteNoRecords)
        End If
        m_Totals.ItemCount += 1
        m_rsPOHeader.MoveNext()
        m_Totals.LineNumber = m_Totals.ItemCount
        RaiseLogEvent("", Log.EntryType.InformationNote)
      End While

        X12.EndGroup()
      Finally
        X12.CloseX12File()
      End Try
      EDIShared.EDIFile_Cleanup(ExportPath, "", True)
      Return True
    End Function

    Private Sub ExportPOBegin(ByRef objX12 As X12)

      With objX12
        .StartTransaction("855")
        .WriteLine("BAK", If(m_SelectNewItems, "00", "06"), "AE", m_rsPOHeader!PONumber.AsString(40), m_rsPOHeader!PODate.AsNCRDate(True))
        .WriteLine("PER", "BD", m_rsPOHeader!BuyerName.AsString(35))
      End With
    End Sub

    ''' <summary>
    ''' Writes the PO1 line from the current ("Now") values, then the ACK lines. Only index 1 of
    ''' aryACK is swapped before each write, so every ACK line repeats the same current quantity,
    ''' unit, ship date and shipper ID.
    ''' </summary>
    Private Function ExportPODetail(ByRef objX12 As X12) As Boolean
      Dim aryACK() As String
      Dim blnItemChange As Boolean
      Dim blnVendorProductChange As Boolean
      Dim blnPriceChange As Boolean
      Dim blnQtyChange As Boolean

      objX12.WriteLine("PO1", m_rsPODetail!LineNumber.AsString(11), m_rsPODetail!QtyOrderedNow.AsNCRDecimal(10), m_rsPODetail!Unit.AsString(2), m_rsPODetail!PriceNow.AsNCRDecimal(14), "", "BP", m_rsPODetail!BuyerProductIDNow.AsString(30), "", "", "VP", m_rsPODetail!VendorProductIDNow.AsString(30))
      aryACK = {"ACK", "IA", m_rsPODetail!QtyOrderedNow.AsNCRDecimal(10), m_rsPODetail!Unit.AsString(2), "002", m_rsPODetail!RequestedShipDateNow.AsNCRDate(True), ShippersID()}

      ' Each flag compares the EDI-side value with the live one: the ship date from tbEDIOrdersEx
      ' against tbOrders, and the vendor product against the order line's ProductID.
      blnItemChange = m_rsPODetail!RequestedShipDate.AsSQLDateTimeString <> m_rsPODetail!RequestedShipDateNow.AsSQLDateTimeString
      blnVendorProductChange = m_rsPODetail!VendorProductID.AsString(-1) <> m_rsPODetail!VendorProductIDNow.AsString(-1)
      blnPriceChange = CDec2(m_rsPODetail!Price.Value, 0D) <> CDec2(m_rsPODetail!PriceNow.Value, 0D)
      blnQtyChange = CDec2(m_rsPODetail!QtyOrdered.Value, 0D) <> CDec2(m_rsPODetail!QtyOrderedNow.Value, 0D)
      ' OrderStatus "X" outranks any change and writes one "IR" line. Otherwise one ACK is written
      ' per changed field, in the order DR, IS, IP, IQ. For example, a price change from 2.50 to
      ' 2.75 plus a quantity change from 10 to 12 writes IP and then IQ, both showing 12.
      If String_IfNull(m_rsPODetail!OrderStatus.Value, "") = "X" Then
        aryACK(1) = "IR"
        objX12.WriteLine(aryACK)
      ElseIf blnItemChange Or blnVendorProductChange Or blnPriceChange Or blnQtyChange Then
        If blnItemChange Then
          aryACK(1) = "DR"
          objX12.WriteLine(aryACK)
        End If
        If blnVendorProductChange Then
          aryACK(1) = "IS"
          objX12.WriteLine(aryACK)
        End If
        If blnPriceChange Then
          aryACK(1) = "IP"
          objX12.WriteLine(aryACK)
        End If
        If blnQtyChange Then
          aryACK(1) = "IQ"
          objX12.WriteLine(aryACK)
        End If
      Else
        objX12.WriteLine(aryACK)
      End If
      Return True
    End Function

    Private Sub ExportPOSummary(ByRef objX12 As X12, LineCount As Integer)
      With objX12
        .WriteLine("CTT", LineCount)
        .EndTransaction()
      End With
    End Sub

    ''' <summary>
    ''' Loads the current header order's EDI lines, sorted by LineNumber, alongside the live values
    ''' that ExportPODetail compares them with.
    ''' </summary>
    Protected Overrides Function PODetailRS() As ADODB.Recordset
      Dim rs As New ADODB.Recordset
      Dim cmd As New ADODB.Command
      With cmd
        ' The WHERE on t3 drops EDI lines with no live order line. The vendor product "Now" column
        ' comes from t2.ProductID and the buyer one from t1.BuyerProductID.
        .CommandText = "SELECT t1.LineNumber,t1.QtyOrdered,t1.Unit,t1.Price,t1.BuyerProductID,t1.VendorProductID,t3.RequestedShipDate,t4.SpecialInstructions,[QtyOrderedNow]=t2.QtyOrdered,[PriceNow]=t2.Price,[VendorProductIDNow]=t2.ProductID,[BuyerProductIDNow]=t1.BuyerProductID,[RequestedShipDateNow]=t4.RequestedShipDate,t4.OrderStatus FROM tbEDIOrderDetailEx t1 LEFT OUTER JOIN tbOrderDetail t2 ON t2.GUIDOrderDetail=t1.GUIDOrderDetail LEFT OUTER JOIN tbEDIOrdersEx t3 ON t3.GUIDOrder=t2.GUIDOrder LEFT OUTER JOIN tbOrders t4 ON t4.GUIDOrder=t2.GUIDOrder WHERE t3.GUIDOrder=? ORDER BY t1.LineNumber"
        .CommandType = CommandTypeEnum.adCmdText
        .AppendParameter("GUIDOrder", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, m_rsPOHeader!GUIDOrder.Value, Nothing, Nothing)
        .ActiveConnection = m_Session.Connections.ConnectionADODB
      End With
      With rs
        .CursorLocation = CursorLocationEnum.adUseClient
        .Open(cmd, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        ' Detaching after a client-side static open keeps the rows readable without a live
        ' connection.
        .ActiveConnection = Nothing
      End With
      Return rs
    End Function

    ''' <summary>
    ''' Takes the text after "SI:" in the special instructions, up to the next line break.
    ''' Instructions of "Dock 4", a line break, "SI:ABC12", a line break and "Call first" give
    ''' "ABC12".
    ''' </summary>
    Private Function ShippersID() As String

      Dim SI As String

      SI = m_rsPODetail!SpecialInstructions.AsString(-1)

      Return SI.SplitAt("SI:", False, False, True).RightHalf.SplitAt(Environment.NewLine, False, False, True).LeftHalf

    End Function


  End Class

End Namespace
