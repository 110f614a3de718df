Imports ACCTivateApp.ACCTivate.DataExchange
Imports DE = ACCTivateApp.ACCTivate.DataExchange
Imports ISC.Instance
Namespace ACCTivateApp.ACCTivate.EDI
  Public Class WHOrders_TabDelimited
    Inherits EDI.WHOrders
    ''' <summary>
    ''' Passes both dependencies straight to the base class; this class keeps no state of its own
    ''' beyond what the base holds.
    ''' </summary>
    Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
      MyBase.New(User, EDIShared)
    End Sub
    ''' <summary>
    ''' Returns False without writing when the base check fails or the mailbox FileFormat is
    ''' anything other than "TAB". Passing an empty name makes ProcessFile derive the file name from
    ''' the mailbox.
    ''' </summary>
    Overrides Function ProcessMailBox(ByVal Totals As ACCTivate.EDI.Summary) As Boolean
      If MyBase.ProcessMailBox(Totals) = False Then Return False
      If Totals.Box.FileFormat <> "TAB" Then Return False
      Return ProcessFile("", Nothing)
    End Function
    ''' <summary>
    ''' Runs the base processing first, then calls Export940 and turns its Boolean result and
    ''' Message into log entries. It returns True only when the export reports success.
    ''' </summary>
    Overrides Function ProcessFile(ByVal FullName As String, Optional ByVal Totals As ACCTivate.EDI.Summary = Nothing) As Boolean
      MyBase.ProcessFile(FullName, Totals)
      Dim BoxSpec As ACCTivate.EDI.MailBox
      ' With no file name supplied, the name is built from the mailbox mask and extension. When
      ' not writing, %FILESTAMP% is replaced by "000000000" before EDIShared expands the mask.
      If FullName.IsEmpty Then
        BoxSpec = m_Totals.Box
        BoxSpec.MailBoxFileMask = EDIShared.File_ExpandMask(m_Session, If(m_Totals.WriteToDatabase, BoxSpec.MailBoxFileMask, BoxSpec.MailBoxFileMask.ReplaceThis("%FILESTAMP%", "000000000")))
        FullName = BoxSpec.MailBoxFileMask & "." & BoxSpec.MailBoxFileExt
      End If
      ' The summary's file name is only recorded for real runs. A collect-only run leaves it
      ' unchanged.
      If m_Totals.WriteToDatabase = True Then
        m_Totals.FileName = System.IO.Path.GetFileName(FullName)
      End If
      Try
        RaiseFoundEvent()
        Dim Message As String = ""
        ' The partner GUID comes from looking up the mailbox's PartnerID in m_EDI. The path handed
        ' over is the mailbox's FullPath, not the FullName computed above.
        Dim ExportStatus As Boolean = Export940(m_User, m_EDI.Partner(m_Totals.Box.PartnerID).GUIDPartner, Message, m_Totals.Box.FullPath(False), m_Totals.WriteToDatabase)
        ' Export940 catches its own errors and returns them in Message, so this branch logs them
        ' and reports the failure.
        If ExportStatus = False Then
          RaiseLogEvent(Message, DE.Log.EntryType.ErrorNote)
          RaiseLogEvent("failure", DE.Log.EntryType.InformationNote)
          Return False
        Else

        End If
        RaiseLogEvent("success", DE.Log.EntryType.InformationNote)
        Return True
      Catch ex As Exception
        ' Covers exceptions thrown outside Export940's own handling, such as the partner lookup.
        ' They are logged with their stack and reported as a failure.
        RaiseLogEvent(ex.SimpleStack, DE.Log.EntryType.ErrorNote)
        RaiseLogEvent("failure", DE.Log.EntryType.InformationNote)
        Return False
      End Try
    End Function
    ''' <summary>
    ''' Appends the buffered text to FileName only when writing is enabled and the buffer holds
    ''' data. The buffer is emptied in every non-throwing case, so a collect-only run discards what
    ''' it built. Exceptions are rethrown to Export940, whose handler cleans up the files.
    ''' </summary>
    Private Function EDIFile_Write(ByVal FileName As String, ByVal Data As System.Text.StringBuilder, Optional ByVal AppendCRLF As Boolean = False, Optional ByVal WriteToDatabase As Boolean = True) As Boolean
      Try
        If WriteToDatabase = True And Data.Length > 0 Then
          If AppendCRLF = True Then Data.Append(vbNewLine)
          ' The "success" note is raised only when the target file does not exist yet, which is
          ' just before the first append creates it.
          If IO.File.Exists(FileName) = False Then RaiseLogEvent("success", DE.Log.EntryType.InformationNote)
          System.IO.File.AppendAllText(FileName, Data.ToString)
        End If
        Data.Length = 0
        Return True
      Catch ex As Exception
        Throw
      End Try
    End Function
    ''' <summary>
    ''' Tabs, CR, LF and Environment.NewLine inside a value become spaces, so field text can never
    ''' split a column or a row. For example, "A&lt;tab&gt;B&lt;CR&gt;&lt;LF&gt;C" becomes "A B C"
    ''' where NewLine is CR LF. The terminator is a tab by default, or a newline for a row's last
    ''' field.
    ''' </summary>
    Private Sub Export940_SetField(ByVal Data As System.Text.StringBuilder, ByVal Value As String, Optional EOField As String = vbTab)
      Value = Value.Replace(vbTab, " ").Replace(Environment.NewLine, " ").Replace(vbCr, " ").Replace(vbLf, " ")
      Data.Append(Value)
      Data.Append(EOField)
    End Sub
    Private Function Export940_SQL(ByVal SendKitComponents As Boolean) As String
      ' Dates are rendered as yyyymmdd text (style 112), with a null DontShipBefore/After becoming
      ' ''. DisplayQtySched divides by DisplayUnitFactor, e.g. 24 / 12 = 2.0000000. The mailbox
      ' path, mask and extension fall back from transaction to partner to the g row, with 'txt' as
      ' the default extension. CustomerProductID and CustomerDescription take the lowest
      ' CustomerProductID match. [BLANK] supplies empty placeholder fields.
      Return ("SELECT o.[GUIDOrder],o.[OrderNumber],o.[PO],o.[JobNumber],[OrderDate]=CONVERT(VARCHAR(10),o.[OrderDate],112),[RequestedShipDate]=CONVERT(VARCHAR(10),o.[RequestedShipDate],112)," &
                                 "[DontShipBefore]=COALESCE(CONVERT(VARCHAR(10),o.[DontShipBefore],112),'')," &
                                 "[DontShipAfter]=COALESCE(CONVERT(VARCHAR(10),o.[DontShipAfter],112),'')," &
                                 "o.[SpecialInstructions],o.[ShippingInstructions],o.[ShipVia],o.[Reference],o.[Reference2],o.[ContactName],o.[ContactPhoneNumber],o.[ContactFax],o.[ContactEMailAddress]," &
                                 "o.[ShipToAddress1],o.[ShipToAddress2],o.[ShipToAddress3],o.[ShipToAddress4],o.[ShipToCity],o.[ShipToState],o.[ShipToZip],o.[ShipToCountry]," &
                                 "o.[SoldToAddress1],o.[SoldToAddress2],o.[SoldToAddress3],o.[SoldToAddress4],o.[SoldToCity],o.[SoldToState],o.[SoldToZip],o.[SoldToCountry]," &
                                 "o.[SubTotal],o.[SalesTax],o.[TotalAmount]," &
                                 "d.[GUIDOrderDetail],d.[ProductID],d.[Description],pai.[UPC],pai.[AlternateProductID],d.[QtyScheduled],[Unit]=COALESCE(d.[Unit],p.[Unit]),d.[Price],[LineAmount]=d.[Amount]," &
                                 "[DisplayQtySched]=CAST(d.[QtyScheduled]/d.[DisplayUnitFactor] AS DECIMAL(19,7)),[DisplayUnit]=COALESCE(d.[DisplayUnit],d.[Unit],p.[Unit]),d.[GUIDProduct],d.[ComponentLevel],d.[LineNumber],o.[GUIDCustomer]," &
                                 "d.[Length],d.[Weight],[ItemReference]=d.[Reference],[ItemSpecialInstructions]=d.[SpecialInstructions]," &
                                 "p.[Height],p.[Width],p.[Volume],p.[InnerPackQty],p.[OuterPackQty]," &
                                 "[MailBoxPath]=REPLACE(REPLACE(COALESCE(NULLIF(t.[MailBoxPath],''),COALESCE(NULLIF(e.[MailBoxOutPath],''),NULLIF(g.[MailBoxOutPath],'')))," & "%SYSTEMOUTPATH%".DBQuote(False) & ",g.[MailBoxOutPath])," & "%SYSTEMINPATH%".DBQuote(False) & ",g.[MailBoxInPath])," &
                                 "[MailBoxFileMask]=REPLACE(REPLACE(COALESCE(NULLIF(t.[MailBoxFileMask],''),COALESCE(NULLIF(e.[MailBoxOutFileMask],''),NULLIF(g.[MailBoxOutFileMask],'')),'')," & "%PARTNERID%".DBQuote(False) & ",e.[PartnerID])," & "%TRANSACTIONID%".DBQuote(False) & ",t.[TransactionID]),[MailBoxFileExt]=COALESCE(NULLIF(t.[MailBoxFileExt],''),COALESCE(NULLIF(e.[MailBoxOutFileExt],''),NULLIF(g.[MailBoxOutFileExt],''),'txt'),'')" &
                                 ",e.[PartnerID],l.[LocationID],w.[WarehouseID],c.[CompanyName],c.[AccountNumber],c.[CustId],i.[SalespersonID],x.[StoreLocation],y.[BuyerProductID],y.[UPCProductID],s.[SCACCode]," &
                                 "b.[BranchID],[BranchName]=b.[Name],[BranchAddress1]=b.[Address1],[BranchAddress2]=b.[Address2],[BranchCity]=b.[City],[BranchState]=b.[State],[BranchZip]=b.[Zip]," &
                                 "[DepartmentNumber]=ad.[Value],[MerchandiseTypeCode]=am.[Value],[CancelDate]=ac.[Value],[ProductGroup]=ap.[Value],[MarkForCode]=af.[Value]," &
                                 "[CustomerProductID]=(SELECT TOP 1 CustomerProductID FROM [dbo].[tbProductCustomer] pc WHERE pc.[GUIDCustomer]=o.[GUIDCustomer] AND pc.[GUIDProduct]=d.[GUIDProduct] ORDER BY pc.[CustomerProductID])," &
                                 "[CustomerDescription]=(SELECT TOP 1 CustomerDescription FROM [dbo].[tbProductCustomer] pc WHERE pc.[GUIDCustomer]=o.[GUIDCustomer] AND pc.[GUIDProduct]=d.[GUIDProduct] ORDER BY pc.[CustomerProductID])" & ",[BLANK]=''" &
                                " FROM [dbo].[tbOrderDetail] d" &
                                " RIGHT JOIN [dbo].[tbOrders] o ON d.[GUIDOrder]=o.[GUIDOrder]" &
                                " INNER JOIN [dbo].[tbWarehouse] w ON w.[GUIDWarehouse]=d.[GUIDWarehouse]" &
                                " INNER JOIN [dbo].[tbEDIPartner] e ON e.[GUIDPartner]=w.[GUIDPartner] LEFT JOIN [dbo].[tbEDIPartnerTransaction] t ON t.[GUIDPartner]=e.[GUIDPartner] AND t.[TransactionID]=" & "940".DBQuote(False) & " LEFT JOIN [dbo].[tbEDIPartnerTransactionOption] pto ON pto.[GUIDPartnerTransaction]=t.[GUIDPartnerTransaction] AND pto.[OptionLabel]='FilterOrdersByWorkFlow'" &
                                " LEFT JOIN(SELECT [GUIDPartner],[PartnerID],[OurID],[MailBoxInPath],[MailBoxInFileMask],[MailBoxInFileExt],[MailBoxOutPath],[MailBoxOutFileMask],[MailBoxOutFileExt] FROM [tbEDIPartner] WHERE [GUIDPartner]=" & "{92DE5A66-EF96-4836-AF4E-0022146294CC}".DBQuote(False) & ") g ON g.[GUIDPartner]=" & "{92DE5A66-EF96-4836-AF4E-0022146294CC}".DBQuote(False) &
                                " LEFT JOIN [dbo].[tbCustomerShip] l ON l.[GUIDLocation]=o.[GUIDLocation]" &
                                " LEFT JOIN [dbo].[tbCustomerShipToInfo] si ON si.[GUIDLocation]=l.[GUIDLocation]" &
                                " LEFT JOIN [dbo].[tbOrderWorkFlowStatus] f ON f.[GUIDOrderWorkFlowStatus]=o.[GUIDOrderWorkFlowStatus]" &
                                " LEFT JOIN [dbo].[tbProduct] p ON p.[GUIDProduct]=d.[GUIDProduct]" &
                                " LEFT JOIN [dbo].[ProductAltID] pai ON pai.[GUIDProduct]=d.[GUIDProduct]" &
                                " INNER JOIN [dbo].[tbCustomer] c ON c.[GUIDCustomer]=o.[GUIDCustomer]" &
                                " LEFT JOIN [dbo].[CustomerCreditStatus] cs ON cs.[GUIDCustomer]=o.[GUIDCustomer]" &
                                " LEFT JOIN [dbo].[tbCarrier] s ON s.[Carrier]=o.[Carrier]" &
                                " LEFT JOIN [dbo].[tbBranch] b ON b.[GUIDBranch]=o.[GUIDBranch]" &
                                " LEFT JOIN [dbo].[tbSalespersonInfo] i ON i.[GUIDSalesperson]=o.[GUIDSalesperson]" &
                                " LEFT JOIN [dbo].[tbEDIOrdersEx] x ON x.[GUIDOrder]=o.[GUIDOrder]" &
                                " LEFT JOIN [dbo].[tbEDIOrderDetailEx] y ON y.[GUIDOrderDetail]=d.[GUIDOrderDetail]" &
                                " LEFT JOIN [dbo].[tbEDIAdditionalInformation] ad ON ad.[GUIDLink]=x.[GUIDTransactionSet] AND ad.[InformationType]='P' AND ad.[ID]='Department Number'" &
                                " LEFT JOIN [dbo].[tbEDIAdditionalInformation] am ON am.[GUIDLink]=x.[GUIDTransactionSet] AND am.[InformationType]='P' AND am.[ID]='Merchandise Type Code'" &
                                " LEFT JOIN [dbo].[tbEDIAdditionalInformation] ac ON ac.[GUIDLink]=x.[GUIDTransactionSet] AND ac.[InformationType]='P' AND ac.[ID]='Cancel Date'" &
                                " LEFT JOIN [dbo].[tbEDIAdditionalInformation] ap ON ap.[GUIDLink]=x.[GUIDTransactionSet] AND ap.[InformationType]='P' AND ap.[ID]='Product Group'" &
                                " LEFT JOIN [dbo].[tbEDIAdditionalInformation] af ON af.[GUIDLink]=x.[GUIDTransactionSet] AND af.[InformationType]='P' AND af.[ID]='Mark For Code'" &
                                " WHERE e.[GUIDPartner]=@GUIDPartner AND d.[Exported940]=0 AND o.[OrderStatus]='S'" &
                                " AND d.[ComponentLevel]" & If(SendKitComponents = True, ">=0", "=0") &
                                " AND d.[QtyScheduled]>0" &
                                " AND((COALESCE(pto.[OptionValue],'')<>'' AND o.[GUIDOrderWorkFlowStatus]=pto.[OptionValue]) OR (COALESCE(pto.[OptionValue],'')='' AND COALESCE(f.[WorkFlowStatus],'')=" & "R".DBQuote(False) & "))" &
                                " AND(COALESCE(cs.[CreditStatus],'')='' OR COALESCE(o.[CreditApprovedBy],'')<>'')" &
                                " AND((COALESCE(si.[HoldShipments],0)=0) OR (o.[RequestedShipDate] NOT BETWEEN si.[HoldFromDate] AND si.[HoldToDate]) OR COALESCE(o.[HoldReleasedBy],'')<>'')") &
                                " ORDER BY o.[OrderNumber],d.[LineNumber]" & If(SendKitComponents = True, ",d.[SubLineNumber]", "")
    End Function
    ''' <summary>
    ''' Writes one "H" record per order: the fixed tokens "H", "940", the partner ID and "N", then
    ''' order fields in a fixed column order that ends with a newline after BranchID. BLANK fields
    ''' hold empty column positions, so inserting, removing or reordering any call shifts every
    ''' later column in the partner's file.
    ''' </summary>
    Private Sub Export940_WriteHeaderRow(ByVal EDIData As System.Text.StringBuilder, ByVal row As DataRow, ByVal PartnerID As String)
      Export940_SetField(EDIData, "H", vbTab)
      Export940_SetField(EDIData, "940", vbTab)
      Export940_SetField(EDIData, PartnerID, vbTab)
      Export940_SetField(EDIData, "N", vbTab)
      Export940_SetField(EDIData, row("PO").ToString, vbTab)
      Export940_SetField(EDIData, row("OrderNumber").ToString, vbTab)
      Export940_SetField(EDIData, row("StoreLocation").ToString, vbTab)
      Export940_SetField(EDIData, row("DepartmentNumber").ToString, vbTab)
      Export940_SetField(EDIData, row("AccountNumber").ToString, vbTab)
      Export940_SetField(EDIData, row("CustId").ToString, vbTab)
      Export940_SetField(EDIData, row("BLANK").ToString, vbTab)
      Export940_SetField(EDIData, row("BLANK").ToString, vbTab)
      Export940_SetField(EDIData, row("SpecialInstructions").ToString, vbTab)
      Export940_SetField(EDIData, row("ShippingInstructions").ToString, vbTab)
      Export940_SetField(EDIData, row("BLANK").ToString, vbTab)
      Export940_SetField(EDIData, row("RequestedShipDate").ToString, vbTab)
      ' CancelDate is stored as text in the additional-information rows. It is parsed as an EDI
      ' date, with Date.MinValue as the fallback, and re-rendered through AsSortableString.
      Export940_SetField(EDIData, row.AsString("CancelDate").EDIDateToDate("", Date.MinValue).AsSortableString(False, True), vbTab)
      Export940_SetField(EDIData, row("MerchandiseTypeCode").ToString, vbTab)
      Export940_SetField(EDIData, row("SCACCode").ToString, vbTab)
      Export940_SetField(EDIData, row("ShipVia").ToString, vbTab)
      Export940_SetField(EDIData, row("ShipToAddress1").ToString, vbTab)
      Export940_SetField(EDIData, row("ShipToAddress2").ToString, vbTab)
      Export940_SetField(EDIData, row("ShipToAddress3").ToString, vbTab)
      Export940_SetField(EDIData, row("ShipToCity").ToString, vbTab)
      Export940_SetField(EDIData, row("ShipToState").ToString, vbTab)
      Export940_SetField(EDIData, row("ShipToZip").ToString, vbTab)
      Export940_SetField(EDIData, row("BLANK").ToString, vbTab)
      Export940_SetField(EDIData, row("LocationID").ToString, vbTab)
      Export940_SetField(EDIData, row("BranchName").ToString, vbTab)
      Export940_SetField(EDIData, row("BranchAddress1").ToString, vbTab)
      Export940_SetField(EDIData, row("BranchAddress2").ToString, vbTab)
      Export940_SetField(EDIData, row("BranchCity").ToString, vbTab)
      Export940_SetField(EDIData, row("BranchState").ToString, vbTab)
      Export940_SetField(EDIData, row("BranchZip").ToString, vbTab)
      Export940_SetField(EDIData, row("BLANK").ToString, vbTab)
      Export940_SetField(EDIData, row("BLANK").ToString, vbTab)
      Export940_SetField(EDIData, row("SoldToAddress1").ToString, vbTab)
      Export940_SetField(EDIData, row("SoldToAddress2").ToString, vbTab)
      Export940_SetField(EDIData, row("SoldToAddress3").ToString, vbTab)
      Export940_SetField(EDIData, row("SoldToCity").ToString, vbTab)
      Export940_SetField(EDIData, row("SoldToState").ToString, vbTab)
      Export940_SetField(EDIData, row("SoldToZip").ToString, vbTab)
      Export940_SetField(EDIData, row("BLANK").ToString, vbTab)
      Export940_SetField(EDIData, row("BLANK").ToString, vbTab)
      Export940_SetField(EDIData, row("OrderDate").ToString, vbTab)
      Export940_SetField(EDIData, row("DontShipBefore").ToString, vbTab)
      Export940_SetField(EDIData, row("DontShipAfter").ToString, vbTab)
      Export940_SetField(EDIData, row("Reference").ToString, vbTab)
      Export940_SetField(EDIData, row("Reference2").ToString, vbTab)
      Export940_SetField(EDIData, row("JobNumber").ToString, vbTab)
      Export940_SetField(EDIData, row("ProductGroup").ToString, vbTab)
      Export940_SetField(EDIData, row("MarkForCode").ToString, vbTab)
      Export940_SetField(EDIData, row("SalespersonID").ToString, vbTab)
      Export940_SetField(EDIData, row("ContactName").ToString, vbTab)
      Export940_SetField(EDIData, row("ContactPhoneNumber").ToString, vbTab)
      Export940_SetField(EDIData, row("ContactFax").ToString, vbTab)
      Export940_SetField(EDIData, row("ContactEMailAddress").ToString, vbTab)
      Export940_SetField(EDIData, row("TotalAmount").ToString, vbTab)
      Export940_SetField(EDIData, row("SubTotal").ToString, vbTab)
      Export940_SetField(EDIData, row("SalesTax").ToString, vbTab)
      Export940_SetField(EDIData, row("CompanyName").ToString, vbTab)
      Export940_SetField(EDIData, row("ShipToCountry").ToString, vbTab)
      Export940_SetField(EDIData, row("BranchID").ToString, vbNewLine)
    End Sub
    ''' <summary>
    ''' Writes one "I" record per exported line. LineNumber is the caller's running count within the
    ''' order, starting at 1, not the database LineNumber column.
    ''' </summary>
    Private Sub Export940_WriteDetailRow(ByVal EDIData As System.Text.StringBuilder, ByVal row As DataRow, ByVal LineNumber As Integer)
      Export940_SetField(EDIData, "I", vbTab)
      Export940_SetField(EDIData, LineNumber.ToString, vbTab)
      Export940_SetField(EDIData, row("UPC").ToString, vbTab)
      Export940_SetField(EDIData, row("ProductID").ToString, vbTab)
      ' The buyer's product ID from the EDI order detail takes priority. When it is empty, the
      ' customer product ID is used, and CustomerProductID is also written again in its own column
      ' further along.
      If row("BuyerProductID").ToString.Length = 0 Then
        Export940_SetField(EDIData, row("CustomerProductID").ToString, vbTab)
      Else
        Export940_SetField(EDIData, row("BuyerProductID").ToString, vbTab)
      End If
      Export940_SetField(EDIData, row("Description").ToString, vbTab)
      Export940_SetField(EDIData, row("QtyScheduled").ToString, vbTab)
      Export940_SetField(EDIData, row("Unit").ToString, vbTab)
      Export940_SetField(EDIData, row("DisplayQtySched").ToString, vbTab)
      Export940_SetField(EDIData, row("DisplayUnit").ToString, vbTab)
      Export940_SetField(EDIData, row("Length").ToString, vbTab)
      Export940_SetField(EDIData, row("Height").ToString, vbTab)
      Export940_SetField(EDIData, row("Width").ToString, vbTab)
      Export940_SetField(EDIData, row("Weight").ToString, vbTab)
      Export940_SetField(EDIData, row("Volume").ToString, vbTab)
      Export940_SetField(EDIData, row("InnerPackQty").ToString, vbTab)
      Export940_SetField(EDIData, row("OuterPackQty").ToString, vbTab)
      Export940_SetField(EDIData, row("AlternateProductID").ToString, vbTab)
      Export940_SetField(EDIData, row("UPCProductID").ToString, vbTab)
      Export940_SetField(EDIData, row("ItemReference").ToString, vbTab)
      Export940_SetField(EDIData, row("ItemSpecialInstructions").ToString, vbTab)
      Export940_SetField(EDIData, row("WarehouseID").ToString, vbTab)
      Export940_SetField(EDIData, row("CustomerProductID").ToString, vbTab)
      Export940_SetField(EDIData, row("CustomerDescription").ToString, vbTab)
      Export940_SetField(EDIData, row("Price").ToString, vbTab)
      Export940_SetField(EDIData, row("LineAmount").ToString, vbNewLine)
    End Sub
    ''' <summary>
    ''' Builds and writes the 940 files for one partner and fills Message with a summary. It returns
    ''' True on success. On any exception it cleans up every file it touched and returns False with
    ''' the error text, without rethrowing.
    ''' </summary>
    Public Function Export940(ByVal User As User,
                           ByVal GUIDPartner As Guid,
                           ByRef Message As String,
                           Optional ByVal FullName As String = "",
                           Optional ByVal WriteToDatabase As Boolean = True) As Boolean
      Dim PartnerID As String = ""
      ' One timestamp is shared by every file of this run, so all %TIMESTAMP% substitutions get
      ' the same value.
      Dim Timestamp As String = Now().ToString("yyyyMMddHHmmss")
      ' This default name only matters when no order row sets a real file name, for example on the
      ' first flush or in failure cleanup.
      Dim FileName As String = FullName.IfEmpty("940." & Timestamp & ".")
      Dim PartnerList As New ArrayList
      Dim FileList As New Dictionary(Of String, Integer)
      ' When called without ProcessFile, there is no summary yet. A TAB/940 summary is built from
      ' the partner's ID so the counters below have somewhere to live.
      If m_Totals Is Nothing Then
        PartnerID = CStr2(ReturnValue(User, "SELECT [PartnerID] FROM [dbo].[tbEDIPartner] WHERE [GUIDPartner]=@GUIDPartner", New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@GUIDPartner", GUIDPartner)}))
        m_Totals = New ACCTivate.EDI.Summary(New ACCTivate.EDI.MailBox(PartnerID, "TAB", "940", "", "", ""), "", "", WriteToDatabase)
      End If
      Try
        Using Session As Session = User.OpenSession(15)
          Dim SendKitComponents As Boolean = False
          Using cmd As New SqlClient.SqlCommand("SELECT OptionValue FROM tbEDIPartnerTransaction AS pt INNER JOIN tbEDIPartnerTransactionOption AS pto ON pt.GUIDPartnerTransaction=pto.GUIDPartnerTransaction AND pto.OptionLabel='SendKitComponents' WHERE pt.GUIDPartner=@GUIDPartner AND pt.TransactionID=" & "940".DBQuote(True),
                                                Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
            cmd.Parameters.AddWithValue("@GUIDPartner", GUIDPartner)
            Dim OptionValue As Object = cmd.ExecuteScalar
            ' Kit components are sent only when the 940 transaction has a SendKitComponents option
            ' whose value CBoolean reads as true. A missing option row leaves them off.
            SendKitComponents = (OptionValue IsNot Nothing AndAlso CBoolean(CStr(OptionValue), False, False) = True)
          End Using
          Dim DT As DataTable
          Using cmd As SqlClient.SqlCommand = SQLCommand_CreateWithParameters(Export940_SQL(SendKitComponents), {New SqlClient.SqlParameter("@GUIDPartner", SqlDbType.UniqueIdentifier)}, False)
            With cmd
              .Parameters("@GUIDPartner").Value = GUIDPartner
              .Connection = Session.Connections.ConnectionADODotNet
              .Transaction = Session.Connections.TransactionADODotNet
            End With
            DT = ReturnDataTable(cmd, "Orders", False)
          End Using
          ' With no matching rows, nothing is written, the temp table is not created and no
          ' updates run. Message still reports zero orders.
          If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
            ' #edi940 lives on this session's connection. The insert command below and
            ' Export940_DoUpdates both depend on it existing there.
            Session.Connections.ExecuteADODotNetCommand("create table #edi940(guiddetail uniqueidentifier,partner varchar(32),guidorder uniqueidentifier);")

            If SendKitComponents = True Then
              DT.Columns.Add("IsFirstComponent", GetType(Boolean))

              ' rowsTop is a deferred LINQ query over DT.Rows, so it is re-evaluated each time it
              ' is enumerated.
              Dim rowsTop As IEnumerable(Of DataRow) = From row As DataRow In DT.Rows Where row.Field(Of Integer)("ComponentLevel") = 0
              ' Selects component rows whose order and line have no top-level row in the result,
              ' for example because the parent was filtered out. These orphans are deleted before
              ' the kit reshaping.
              Dim RowsDel As IEnumerable(Of DataRow) = From row As DataRow In DT.Rows Where Not rowsTop.Any(Function(t) t.Field(Of Guid)("GUIDOrder") = row.Field(Of Guid)("GUIDOrder") AndAlso t.Field(Of Integer)("LineNumber") = row.Field(Of Integer)("LineNumber"))
              For Each row In RowsDel.ToList
                row.Delete()
              Next
              ' AcceptChanges physically removes the deleted rows, so later index arithmetic and
              ' queries see only the remaining rows.
              DT.AcceptChanges()
              ' Collects each distinct order/line pair that still has component rows under it.
              Dim LineNumbersins = From row As DataRow In DT.Rows
                                   Where row.Field(Of Integer)("ComponentLevel") > 0
                                   Select GUIDOrder = row.Field(Of Guid)("GUIDOrder"), LineNumber = row.Field(Of Integer)("LineNumber")
                                   Distinct
              ' Reassigned to only those top-level rows that actually have components. Plain lines
              ' without components are left alone.
              rowsTop = From rowTop As DataRow In DT.Rows
                        Join rowSub In LineNumbersins On rowTop.Field(Of Guid)("GUIDOrder") Equals rowSub.GUIDOrder And rowTop.Field(Of Integer)("LineNumber") Equals rowSub.LineNumber
                        Where rowTop.Field(Of Integer)("ComponentLevel") = 0
                        Select rowTop
              ' Uses the row directly after each parent as its first component, relying on the
              ' query ordering by order, line and subline. That row takes the parent's Price and
              ' LineAmount and is flagged IsFirstComponent.
              For Each rowParent As DataRow In rowsTop
                With DT.Rows(DT.Rows.IndexOf(rowParent) + 1)
                  .Item("Price") = rowParent.Item("Price")
                  .Item("LineAmount") = rowParent.Item("LineAmount")
                  .Item("IsFirstComponent") = True
                End With
              Next
              ' ToList materialises the parents before any deletion, so deleting does not disturb
              ' the deferred query. After this step only plain lines and components remain.
              For Each row In rowsTop.ToList
                row.Delete()
              Next
              DT.AcceptChanges()
            End If

            Dim sb As New System.Text.StringBuilder
            ' For one chosen detail, inserts every detail row sharing its order and line number. A
            ' single insert therefore marks a whole kit line, parent and all components, or a
            ' plain line together with any components.
            Using cmdUpdate As SqlClient.SqlCommand = SQLCommand_CreateWithParameters("INSERT INTO #edi940 SELECT od_all.GUIDOrderDetail,@PartnerID,od.GUIDOrder FROM tbOrderDetail AS od_all INNER JOIN tbOrderDetail AS od ON od.GUIDOrder=od_all.GUIDOrder AND od.LineNumber=od_all.LineNumber WHERE od.GUIDOrderDetail=@GUIDOrderDetail",
              {New SqlClient.SqlParameter("@GUIDOrderDetail", SqlDbType.UniqueIdentifier),
               New SqlClient.SqlParameter("@PartnerID", SqlDbType.VarChar)}, False)
              cmdUpdate.Connection = Session.Connections.ConnectionADODotNet
              With m_Totals
                ' ItemCount counts orders (H rows), LineCount counts detail rows, and
                ' TotalLines/LineNumber drive progress reporting.
                .ItemCount = 0
                .LineCount = 0
                ' Holds the GUIDOrder of the previous row. A change in value marks the start of a
                ' new order.
                Dim WarehouseLoop As String = ""
                Dim Item As Integer = 1
                Dim BranchID As String
                .LineNumber = 0
                .TotalLines = DT.Rows.Count
                Dim MailBoxPathSub As String
                For r As Integer = 0 To DT.Rows.Count - 1
                  Dim Row As DataRow = DT.Rows(r)
                  ' A missing branch ID is substituted with "MissingBranchID", so the path and
                  ' file name still resolve and the directory check below applies to that text.
                  BranchID = Row.AsString("BranchID").IfEmpty("MissingBranchID")
                  MailBoxPathSub = Row.AsString("MailBoxPath").ReplaceThis("%BRANCHID%", BranchID)
                  ' A missing output directory aborts the whole run. The exception reaches the
                  ' handler that cleans up the files written so far.
                  If Not IO.Directory.Exists(MailBoxPathSub) Then Throw New Exception("The path " & MailBoxPathSub.QuotedText("""", False, False) & " does not exist.")
                  ' On each new order, the previous order's buffer is flushed to its file first.
                  ' On the first row the buffer is empty, so nothing is written.
                  If WarehouseLoop <> Row("GUIDOrder").ToString Then
                    EDIFile_Write(FileName, sb, False, WriteToDatabase)
                    .ItemCount += 1
                    WarehouseLoop = Row("GUIDOrder").ToString
                    ' The file name comes from the row's mask with %TIMESTAMP% and %BRANCHID%
                    ' filled in and %FILESTAMP% dropped. Orders that resolve to the same path are
                    ' appended to one file.
                    FileName = Row("MailBoxFileMask").ToString.ReplaceThis("%TIMESTAMP%", Timestamp).ReplaceThis("%BRANCHID%", BranchID)
                    If FileName.ContainsThis("%FILESTAMP%", True) Then FileName = FileName.ReplaceThis("%FILESTAMP%", "")
                    FileName = IO.Path.Combine(MailBoxPathSub, FileName & "." & Row("MailBoxFileExt").ToString)
                    PartnerID = Row("PartnerID").ToString.TrimEnd
                    If PartnerList.Contains(PartnerID) = False Then PartnerList.Add(PartnerID)
                    ' A new path starts at 1 for its H row. A path already used by an earlier
                    ' order gains 1 for this order's H row.
                    If FileList.ContainsKey(FileName) = False Then FileList.Add(FileName, 1) Else FileList(FileName) += 1
                    Export940_WriteHeaderRow(sb, Row, PartnerID)
                    Item = 1
                  End If
                  .LineCount += 1
                  FileList(FileName) += 1
                  Export940_WriteDetailRow(sb, Row, Item)

                  ' Only top-level lines and flagged first components trigger the insert. Each kit
                  ' line is recorded once, through the line-wide insert above.
                  If Row.Field(Of Integer)("ComponentLevel") = 0 OrElse Row.Field(Of Boolean?)("IsFirstComponent").GetValueOrDefault() Then
                    With cmdUpdate
                      .Parameters("@GUIDOrderDetail").Value = Row.Field(Of Guid)("GUIDOrderDetail")
                      .Parameters("@PartnerID").Value = PartnerID
                      .ExecuteNonQuery()
                    End With
                  End If
                  Item += 1
                  ' Reports the zero-based row index as progress and raises an empty log note for
                  ' each row.
                  .LineNumber = r
                  RaiseLogEvent("", DE.Log.EntryType.InformationNote)
                Next
              End With
            End Using
            ' Flushes the last order, which the loop's new-order check never reaches.
            EDIFile_Write(FileName, sb, False, WriteToDatabase)
            ' A collect-only run skips control rows, uploads and database updates. The temp table
            ' inserts made in the loop stay unapplied.
            If WriteToDatabase = True Then
              Dim FileCount As Integer = FileList.Count
              ' With more than one file, the summary shows "multiple files" and each name is
              ' logged instead. With exactly one, the loop below records its short name.
              m_Totals.FileName = If(FileCount > 1, "multiple files", "")

              For Each FileKey As String In FileList.Keys
                Dim ShortName As String = IO.Path.GetFileName(FileKey)
                ' Appends a closing "C" control row to each file after all orders, carrying the
                ' row count plus one for the C row itself. The buffer is empty here after the
                ' final flush.
                Export940_SetField(sb, "C", vbTab)
                Dim add As Integer = FileList(FileKey) + 1
                Export940_SetField(sb, add.ToString, Environment.NewLine)
                EDIFile_Write(FileKey, sb, False, WriteToDatabase)
                RaiseFTPUploadEvent(FileKey)
                If FileCount = 1 Then
                  m_Totals.FileName = ShortName
                Else
                  RaiseLogEvent("file: {0}.".FormatWith(ShortName.QuotedText("""", False, False)), DE.Log.EntryType.InformationNote)
                End If
              Next

              ' Passes the last order's PartnerID together with the list of every partner seen.
              ' The per-partner workflow update loops over that list.
              Export940_DoUpdates(Session, User, PartnerID, PartnerList)
            End If
          End If
        End Using
        ' Builds the summary from ItemCount and LineCount. The verb's number follows LineCount,
        ' and the file count is only included for real runs.
        Message = "order".ToPlural(m_Totals.ItemCount, True) & " containing " & "item".ToPlural(m_Totals.LineCount, True) &
                  " " & "was".ToPlural(m_Totals.LineCount, False) & " " & If(WriteToDatabase = True, "written", "collected") &
                  If(WriteToDatabase = True, " into " & FileList.Count & " files", "") & "."
        Return True
      Catch ex As Exception
        ' Cleanup receives every file name of the run, or the default name if none was set.
        If FileList.Count = 0 Then EDIShared.EDIFile_Cleanup(FileName, Message, True)
        For Each FileKey As String In FileList.Keys
          EDIShared.EDIFile_Cleanup(FileKey, Message, True)
        Next
        ' Keeps any text already in Message (for example from cleanup), then appends the exception
        ' text and "No orders written."
        Message = (If(Message.IsEmpty, "", Message & Environment.NewLine)) & ex.Message & Environment.NewLine & "No orders written."
        Return False
      End Try
    End Function
    ''' <summary>
    ''' Applies the export to the database after the files are written. It must run on the same
    ''' session that filled #edi940, since the temp table is only visible on that connection.
    ''' </summary>
    Private Sub Export940_DoUpdates(ByVal Session As Session,
                                   ByVal User As User, ByVal PartnerID As String, ByVal PartnerList As ArrayList)
      Dim dtNow As Date = Nothing
      ' Reads the server time into @now and flags every detail in #edi940 as exported at that
      ' time. The output value is reused below, so the detail and order stamps match exactly.
      Using cmd As New SqlClient.SqlCommand("select @now=getdate();" & Environment.NewLine &
                                            "update [dbo].[tbOrderDetail]" & Environment.NewLine &
                                            "set [Exported940]=1,[Exported940Date]=@now" & Environment.NewLine &
                                            "from [dbo].[tbOrderDetail] d" & Environment.NewLine &
                                            "inner join #edi940 g on g.[guiddetail]=d.[GUIDOrderDetail];" & Environment.NewLine,
                                              Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
        With cmd.Parameters.Add("@now", SqlDbType.DateTime)
          .Direction = ParameterDirection.Output
        End With
        With cmd
          .ExecuteNonQuery() : dtNow = .Parameters("@now").Value
        End With
      End Using
      ' Moves each order in #edi940 to a partner-configured workflow status and records the logon
      ' and the same timestamp. The update is restricted to one partner per execution.
      Using cmd As New SqlClient.SqlCommand("update [dbo].[tbOrders]" & Environment.NewLine &
                                            "set [GUIDOrderWorkFlowStatus]=@OrderWorkflowStatus" & Environment.NewLine &
                                            ",[WorkFlowStatusChangedBy]=@LogonID" & Environment.NewLine &
                                            ",[WorkFlowStatusDate]=@now" & Environment.NewLine &
                                            ",[UpdatedBy]=@LogonID" & Environment.NewLine &
                                            ",[UpdatedDate]=@now" & Environment.NewLine &
                                            "from #edi940 g" & Environment.NewLine &
                                            "inner join [dbo].[tbOrders] o" & Environment.NewLine &
                                            "on o.[GUIDOrder]=g.[GUIDOrder]" & Environment.NewLine &
                                            "where g.[partner]=@PartnerID" & Environment.NewLine,
                                            Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
        With cmd.Parameters
          .AddWithValue("@LogonID", User.LogonID)
          .AddWithValue("@now", dtNow)
          .Add("@OrderWorkflowStatus", SqlDbType.UniqueIdentifier)
          .Add("@PartnerID", SqlDbType.VarChar)
        End With
        ' The loop reuses the PartnerID parameter variable. Partners whose 940 OrderWorkflowStatus
        ' setting is not a valid GUID are skipped, so their orders keep their current workflow
        ' status.
        For Each PartnerID In PartnerList
          Dim ci As String = m_EDI.Partner(PartnerID).TransactionInfo("940")("OrderWorkflowStatus")
          Dim GUIDOrderWorkFlowStatus As New Guid
          If Guid.TryParse(ci, GUIDOrderWorkFlowStatus) = True Then
            With cmd.Parameters
              .Item("@OrderWorkflowStatus").Value = GUIDOrderWorkFlowStatus
              .Item("@PartnerID").Value = PartnerID
            End With
            cmd.ExecuteNonQuery()
          End If
        Next
      End Using
      ' Dropping the temp table lets a later export on the same session create #edi940 again
      ' without a name conflict.
      Using cmd As New SqlClient.SqlCommand("drop table #edi940",
                                            Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)

        cmd.ExecuteNonQuery()
      End Using
    End Sub
  End Class
End Namespace
