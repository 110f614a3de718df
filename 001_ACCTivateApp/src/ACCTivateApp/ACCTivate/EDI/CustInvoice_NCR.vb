' Exports selected customer invoices in the NCR layout as X12 810 transactions; inbound file
' handling is left to the base class, which this class only wraps with log messages.
' ExportSelectedInvoices walks the invoice header recordset and loads each invoice's detail lines
' through InvoiceDetailRS and InvoiceDetailCMD. For each invoice it calls ExportInvoiceBegin, then
' ExportInvoiceDetail once per line, then ExportInvoiceSummary, in that order, and adds to the
' running totals in m_Totals. Output goes to a ".wrk" file, which is renamed onto the export path
' only while FileHasLines remains true.
Imports ADODB
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.EDI.EDIExtensions

Namespace ACCTivateApp.ACCTivate.EDI

  Friend Class CustInvoice_NCR
    Inherits CustInvoice

#Region " Initialization "

    Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
      MyBase.New(User, EDIShared)
    End Sub

#End Region

    ''' <summary>
    ''' Returns False when the base check fails or the mailbox format is not "NCR"; otherwise it
    ''' calls ProcessFile with an empty name and no totals, ignores that result, and returns True.
    ''' </summary>
    Public Overrides Function ProcessMailBox(ByVal Totals As Summary) As Boolean
      If Not MyBase.ProcessMailBox(Totals) Then Return False

      If Totals.Box.FileFormat <> "NCR" Then Return False

      ProcessFile("", Nothing)

      Return True
    End Function

#Region "File Processing Logic"

#Region "Process Inbound File "

    ''' <summary>
    ''' The outcome depends only on the base ProcessFile: a base failure logs "failure" and returns
    ''' False, and every other path logs "success" and returns True.
    ''' </summary>
    Public Overrides Function ProcessFile(ByVal FullName As String, Optional ByVal Totals As Summary = Nothing) As Boolean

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

#End Region

#Region " Process Outbound File "

    Protected Overrides Function ExportSelectedInvoices(ByVal ExportPath As String) As Boolean
      Dim X As X12
      ' Prepared once and reused for each invoice. Style 112 formats the current date as digits
      ' only, so casting it back to DATETIME stores today's date at midnight.
      Dim UpdateCMD As New CommandClass
      Dim FileHasLines As Boolean = True
      Dim Cancel As Boolean = False
      Dim ex As Exception = Nothing

      Dim LineCount As Integer
      Dim PackQuantity As Integer
      Dim PackWeight As Integer

      With UpdateCMD
        .CommandText = "UPDATE tbInvoice SET Exported=1,ExportDate=CAST(CONVERT(VARCHAR(15),GETDATE(),112) AS DATETIME) WHERE GUIDInvoice=?"
        .ActiveConnection = m_Session.Connections.ConnectionADODB
        .AppendParameter("GUIDInvoice", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, Nothing, Nothing, Nothing)
        .Prepared = True
      End With

      '-- Initial the ANSI X12 Interface 
      X = New X12(m_Transaction.OurAppCode, m_Transaction.PartnerAppCode, InterchangeControlVersion.Version_3020)
      ' The interchange control number is the next "ICN" serial for this partner, so each export
      ' draws a new one.
      With X
        .SenderIIDQualifier = m_Partner.OurIDQualifier
        .SenderID = m_Partner.OurID
        .SenderAppCode = m_Transaction.OurAppCode
        .ReceiverIIDQualifier = m_Partner.PartnerIDQualifier
        .ReceiverID = m_Partner.PartnerID
        .ReceiverAppCode = m_Transaction.PartnerAppCode
        .UsageIndicator = m_Transaction.UsageIndicator
        .InterchangeControlNumber = EDIShared.GetNextSerialNumber(m_Session, "ICN", m_Partner.GUIDPartnerAsString)
      End With

      ' The work file is opened with "*" and "~" as its delimiters.
      X.OpenX12File(ExportPath & ".wrk", False, "*", "~")
      Try

      X.StartGroup("IN")

      ' TotalLines holds the header count, while LineNumber follows ItemCount as each invoice
      ' finishes.
      m_Totals.ItemCount = 0
      m_Totals.LineNumber = 0
      m_Totals.TotalLines = m_rsInvoiceHeader.RecordCount

      m_rsInvoiceHeader.MoveFirst()
      Do Until m_rsInvoiceHeader.EOF
        Try
          ' A detail query failure is kept in ex and ends the loop; it is logged only after the
          ' file has been closed.
          m_rsInvoiceDetail = InvoiceDetailRS(m_rsInvoiceHeader.Fields("GUIDInvoice").AsGUIDString)
        Catch caught As Exception
          ex = caught
          Cancel = True
          Exit Do
        End Try

        FileHasLines = ExportInvoiceBegin(X)
        If FileHasLines = False Then Exit Do

        ' The per-invoice counters restart here, so each summary sees only its own lines.
        LineCount = 0
        PackQuantity = 0
        PackWeight = 0

        If m_rsInvoiceDetail.HasRecords(False, False) Then
          Do Until m_rsInvoiceDetail.EOF
            LineCount += 1
            ' Weight counts only when both quantity and weight are present, as quantity times unit
            ' weight rounded by CInt; for example 3 × 2.5 = 7.5 rounds to 8.
            If Not IsDBNull(m_rsInvoiceDetail.Fields("QtyShipped").Value) Then
              PackQuantity += CInt(m_rsInvoiceDetail.Fields("QtyShipped").Value)
              If Not IsDBNull(m_rsInvoiceDetail.Fields("Weight").Value) Then PackWeight += CInt(CDec2(m_rsInvoiceDetail.Fields("QtyShipped").Value) * CDec2(m_rsInvoiceDetail.Fields("Weight").Value))
            End If
            FileHasLines = ExportInvoiceDetail(X)
            If FileHasLines = False Then Exit Do
            m_rsInvoiceDetail.MoveNext()
          Loop
        End If

        FileHasLines = ExportInvoiceSummary(X, LineCount, PackQuantity, PackWeight)
        If FileHasLines = False Then Exit Do
        ' The invoice is flagged as exported only for the ReSubmitByDate and NotSubmitted
        ' selection methods.
        If m_Totals.Box.SelectionMethod.IsIn(SelectionType.ReSubmitByDate, SelectionType.NotSubmitted) Then UpdateCMD.Execute(, {m_rsInvoiceHeader.Fields("GUIDInvoice").Value}, ExecuteOptionEnum.adExecuteNoRecords)
        m_Totals.ItemCount += 1
        m_Totals.LineCount += LineCount
        m_Totals.LineNumber = m_Totals.ItemCount
        ' FirstID is set once, from the first invoice written; LastID is overwritten each time, so
        ' the two bracket the invoices in export order.
        If m_Totals.FirstID.IsEmpty Then m_Totals.FirstID = m_rsInvoiceHeader.Fields("InvoiceNumber").AsString(-1)
        m_Totals.LastID = m_rsInvoiceHeader.Fields("InvoiceNumber").AsString(-1)
        m_rsInvoiceHeader.MoveNext()
        RaiseLogEvent(String.Empty, Log.EntryType.InformationNote)
      Loop

        ' The group trailer is written only if the loop ends without throwing, but the Finally
        ' block always closes the file.
        X.EndGroup()
      Finally
        X.CloseX12File()
      End Try
      Try
        ' This removes any earlier export file, and a failure to delete it is ignored. The rename
        ' still runs, but only when FileHasLines is true; otherwise the ".wrk" file is left where
        ' it is.
        Kill(ExportPath)
      Catch killError As Exception
      Finally
        If FileHasLines Then m_Totals.FileName = IO.Path.GetFileName(ExportPath) : Rename(ExportPath & ".wrk", ExportPath)
      End Try

      ResetRS(m_rsInvoiceHeader)

      If ex IsNot Nothing Then ErrorLog.MsgLog(ex.Message, ex, "") : RaiseLogEvent(ex.SimpleStack, Log.EntryType.ErrorNote)

      Return FileHasLines
    End Function

#Region " Group Export Logic "

    ''' <summary>
    ''' Opens an 810 transaction. BIG carries the invoice date, the invoice number and the PO (each
    ''' cut to 22 characters), with an empty element between them, and REF VR carries the "VR" entry
    ''' taken from SpecialInstructions.
    ''' </summary>
    Private Function ExportInvoiceBegin(ByRef objX12 As X12) As Boolean
      With objX12
        .StartTransaction("810")
        .WriteLine({"BIG", m_rsInvoiceHeader.Fields("InvoiceDate").AsNCRDate(True), m_rsInvoiceHeader.Fields("InvoiceNumber").AsString(22), "", m_rsInvoiceHeader.Fields("PO").AsString(22)})

        .WriteLine({"REF", "VR", m_rsInvoiceHeader.Fields("SpecialInstructions").AsString(-1).EDIKeyedItem("VR")})
      End With
      Return True
    End Function

#End Region

#Region " Detail Export Logic "

    ''' <summary>
    ''' If the EDI order line number is empty, the invoice line number is used instead. The unit is
    ''' cut to two upper-case characters, and ProductID is written under both the VP and BP
    ''' qualifiers.
    ''' </summary>
    Private Function ExportInvoiceDetail(ByRef objX12 As X12) As Boolean
      With objX12
        '-- This line will utilizing the originating page
        '-- number for the line item as defined during the
        '-- order expansion process.
        .WriteLine({"IT1", m_rsInvoiceDetail.Fields("POLineNumber").AsString(-1).IfEmpty(m_rsInvoiceDetail.Fields("LineNumber").AsNCRDecimal(11)), m_rsInvoiceDetail.Fields("QtyShipped").AsNCRDecimal(10), m_rsInvoiceDetail.Fields("Unit").AsString(-1).VBLeft(2).ToUpper(), m_rsInvoiceDetail.Fields("Price").AsNCRDecimal(14), "", "VP", m_rsInvoiceDetail.Fields("ProductID").AsString(30), "BP", m_rsInvoiceDetail.Fields("ProductID").AsString(30)})
      End With

      Return True
    End Function

#End Region

#Region " Summary Export Logic "

    ''' <summary>
    ''' An empty formatted total is written to TDS as "0". CTT carries nLines, the number of detail
    ''' rows counted for this invoice, and EndTransaction then closes the 810.
    ''' </summary>
    Private Function ExportInvoiceSummary(ByRef objX12 As X12, ByVal nLines As Integer, ByVal nUnits As Integer, ByVal nWeight As Integer) As Boolean
      With objX12
        .WriteLine({"REF", "SI", m_rsInvoiceHeader.Fields("SpecialInstructions").AsString(-1).EDIKeyedItem("SI")})
        If m_rsInvoiceHeader.Fields("TotalAmount").AsNCRNumeric(2) = "" Then
          .WriteLine({"TDS", "0"})
        Else
          .WriteLine({"TDS", m_rsInvoiceHeader.Fields("TotalAmount").AsNCRNumeric(2)})
        End If
        .WriteLine({"CTT", CStr(nLines)})
        .EndTransaction()
      End With

      Return True
    End Function

#End Region

#End Region

#End Region

#Region "Process RS"

    Protected Overrides Function InvoiceDetailCMD(Optional ByVal GUIDInvoice As String = "") As ADODB.Command
      ' A Static local in an instance method is created on the first call and then reused by that
      ' instance.
      Static r As ADODB.Command = Nothing

      If r Is Nothing Then
        r = New CommandClass
        With r
          ' Only top-level lines (ComponentLevel 0) with a nonzero shipped quantity are returned,
          ' in line-number order. The left joins keep a line even when it has no product,
          ' alternate ID or EDI order row.
          .CommandText = "SELECT d.LineNumber,d.QtyShipped,p.Weight,d.Unit,d.Price,d.Description,d.LineTaxAmount,d.ProductID,pai.AlternateProductID,pai.UPC,d.GUIDOrderDetail,[POLineNumber]=o.LineNumber FROM tbInvoiceDetail AS d LEFT JOIN tbProduct AS p ON p.GUIDProduct=d.GUIDProduct LEFT JOIN ProductAltID AS pai ON pai.GUIDProduct=p.GUIDProduct LEFT JOIN tbEDIOrderDetailEx AS o ON o.GUIDOrderDetail=d.GUIDOrderDetail WHERE d.ComponentLevel=0 AND d.QtyShipped<>0 AND d.GUIDInvoice=? ORDER BY d.LineNumber"
          .ActiveConnection = m_Session.Connections.ConnectionADODB
          .AppendParameter("GUIDInvoice", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, Nothing, Nothing, Nothing)
          .Prepared = True
        End With
      End If

      ' An empty argument leaves the previously bound invoice GUID in place.
      If GUIDInvoice.IsNotEmpty Then r.Parameters("GUIDInvoice").Value = GUIDInvoice

      Return r
    End Function

    ''' <summary>
    ''' Returns a disconnected, read-only recordset. Any failure is rethrown to
    ''' ExportSelectedInvoices, which records it and stops the export.
    ''' </summary>
    Private Function InvoiceDetailRS(ByVal GUIDShipment As String) As ADODB.Recordset
      Dim r As ADODB.Recordset = Nothing

      Try
        Dim m As ADODB.Command = InvoiceDetailCMD(GUIDShipment)
        r = m_Session.Connections.ReturnDisconnectedReadonlyRS(m)
      Catch ex As Exception
        Throw
      End Try

      Return r
    End Function

#End Region

  End Class
End Namespace
