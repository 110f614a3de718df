' Builds outgoing 810 invoice files for one EDI trading partner. A caller hands a Summary to
' ProcessMailBox, which accepts only 810 transactions, and then calls ProcessFile, which resolves
' the partner, loads the selected invoice headers into m_rsInvoiceHeader and either only counts
' them or writes them through the overridable ExportSelectedInvoices. The SQL for headers and for
' allowed dates filters on the same unexported, type 'O', non-negative rules and switches its
' joins by database schema. Subclasses supply the detail query and the export itself, and the
' events report progress, logging and finished files to the host.
Imports ADODB

Namespace ACCTivateApp.ACCTivate.EDI
    Friend Class CustInvoice
#Region "Fields"
        Protected m_EDI As EDIShared
        Protected m_User As User
        Protected m_Session As Session
        ''' <summary>
        ''' Shared with the caller. ProcessFile reads it when no Totals is passed, so ProcessMailBox
        ''' or an earlier ProcessFile must have set it first.
        ''' </summary>
        Protected m_Totals As Summary
        ''' <summary>
        ''' Cached across ProcessFile calls and reloaded only when the mailbox's PartnerID differs
        ''' from the cached one.
        ''' </summary>
        Protected m_Partner As EDIPartner
        Protected m_Transaction As EDITransaction
        Protected Const MESSAGE_BOX_TITLE As String = "Send Invoices"
        ''' <summary>
        ''' Read by InvoiceSQL, so it must be assigned before InvoiceRS builds its query. "E" limits
        ''' results to invoices whose order has OriginType 'E'.
        ''' </summary>
        Protected m_InvoiceSelection As String
        Protected m_StoreAsAlternateCustID As Boolean
        ''' <summary>
        ''' Kept after ProcessFile returns so that a subclass's ExportSelectedInvoices can walk the
        ''' selected headers.
        ''' </summary>
        Protected m_rsInvoiceHeader As Recordset
        Protected m_rsInvoiceDetail As Recordset
#End Region
#Region "Events"
        Public Event FTPUpload(ByVal FullName As String)
        Public Event FoundItem(ByVal Totals As Summary)
        Public Event LogInfo(ByVal Message As String, ByVal EntryType As Global.ACCTivateApp.ACCTivate.DataExchange.Log.EntryType)
#End Region
#Region "Constructor"
        Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
            ' The user and session come from the shared EDI object, so every query here runs on
            ' that object's session.
            m_User = EDIShared.User
            m_EDI = EDIShared
            m_Session = m_EDI.Session
        End Sub
#End Region
#Region "Public Sends"
        ''' <summary>
        ''' Stores Totals for the following ProcessFile call and answers True only for 810 (invoice)
        ''' mailboxes.
        ''' </summary>
        Overridable Function ProcessMailBox(ByVal Totals As Summary) As Boolean
            'may not need this; since most get are based on the records in
            'the mailbox; ie. Sign On/Off, lookups etc.  If we are in here
            'we do not have records to select for.  Invoices are selected
            'from the invoice table, and sometimes, from the contents of
            'the corresponding 997 if acknowledgment is desired...  not based on the 997
            'transaction in the mail box, more that we are looking for the absence of
            'the 997 to let us know we need to send out an invoice.
            m_Totals = Totals
            Return (m_Totals.Box.TransactionID = "810")
        End Function

        ''' <summary>
        ''' Returns True when the count-only pass finishes, when no invoices match, or when the
        ''' export succeeds. It returns False when the user declines an overwrite, when the export
        ''' fails, or when an error is caught and logged. A missing partner throws, because that
        ''' check sits outside the Try.
        ''' </summary>
        Overridable Function ProcessFile(ByVal FullName As String, Optional ByVal Totals As Summary = Nothing) As Boolean
            If Totals IsNot Nothing Then
                m_Totals = Totals
            End If

            If (m_Partner Is Nothing) OrElse m_Totals.Box.PartnerID <> m_Partner.PartnerID Then
                m_Partner = m_EDI.Partner(m_Totals.Box.PartnerID)
            End If

            If m_Partner Is Nothing Then
                Throw New ACCTivateException("Partner " & m_Totals.Box.PartnerID.QuotedText & " not found.")
            Else
                m_Transaction = m_Partner.TransactionInfo.Item("810")
            End If

            ' FoundItem fires before any query runs, so listeners see the Summary before its
            ' counts are filled in.
            Me.RaiseFoundEvent()
            ' With no path given, a database run builds the outbound name from the mailbox
            ' settings using sequence "000". Any other run uses the box's own full path.
            If FullName.IsEmpty Then
                If m_Totals.WriteToDatabase Then
                    With m_Totals.Box
                        FullName = m_EDI.Mailbox_ExpandOut(.MailBoxPath, .MailBoxFileMask, .MailBoxFileExt, .TransactionID, "000")
                    End With
                Else
                    FullName = m_Totals.Box.FullPath()
                End If
            End If

            'setup values needed in processing
            m_InvoiceSelection = m_Transaction.InvoiceSelection.IfEmpty("E")
            m_StoreAsAlternateCustID = m_Partner.StoreAsAlternateCustID

            Try
                ' Partner, transaction and m_InvoiceSelection are all set by this point, because
                ' InvoiceRS reads them while building its SQL and parameters.
                m_rsInvoiceHeader = InvoiceRS(m_Totals.Box)

                If m_rsInvoiceHeader.HasRecords Then
                    m_Totals.ItemCount = m_rsInvoiceHeader.RecordCount
                Else
                    m_Totals.ItemCount = 0
                End If

                ' A run that does not write to the database only counts. For example, 3 invoices
                ' with 4, 2 and 5 detail lines give LineCount 11 and TotalLines 14. Nothing is
                ' written and no FTP event fires.
                If m_Totals.WriteToDatabase.IsFalse Then
                    ' InvoicesItemTotalCount leaves the header recordset at EOF. That is
                    ' acceptable here only because the method returns right after.
                    m_Totals.LineCount = InvoicesItemTotalCount(m_rsInvoiceHeader)
                    m_Totals.TotalLines = m_Totals.ItemCount + m_Totals.LineCount
                    Me.RaiseLogEvent("", Global.ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.InformationNote)
                    Return True
                End If

                If m_Totals.ItemCount = 0 Then
                    Return True
                End If

                'export current begin - end invoices
                If IO.File.Exists(FullName) Then
                    Dim Message As String
                    Message = FullName.QuotedText & " will be overwritten." & ControlChars.Lf & "Do you wish to continue?"
                    ' The default button is No, so pressing Enter keeps the existing file and ends
                    ' with False.
                    Select Case MessageBox.Show(Message, MESSAGE_BOX_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                        Case Windows.Forms.DialogResult.Yes
                            Kill(FullName)
                        Case Else
                            Return False
                    End Select
                End If

                ' FTPUpload is raised only after ExportSelectedInvoices reports success, so
                ' listeners never upload a partial or unwritten file.
                If Me.ExportSelectedInvoices(FullName) Then
                    Me.RaiseFTPUploadEvent(FullName)
                    Return True
                End If
                Return False

            Catch exErr As Exception
                ' Errors are not rethrown. The stack and a "failure" note go to the log and the
                ' caller gets False.
                Me.RaiseLogEvent(exErr.SimpleStack, Global.ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.ErrorNote)
                Me.RaiseLogEvent("failure", Global.ACCTivateApp.ACCTivate.DataExchange.Log.EntryType.InformationNote)
            End Try
            Return False

        End Function
        Protected Overridable Function ExportSelectedInvoices(ByVal ExportPath As String) As Boolean
            Return False
        End Function

#End Region

#Region "Event Raisers"
        Protected Sub RaiseFTPUploadEvent(ByVal FullName As String)
            RaiseEvent FTPUpload(FullName)
        End Sub
        Protected Sub RaiseFoundEvent()
            RaiseEvent FoundItem(m_Totals)
        End Sub
        Protected Sub RaiseLogEvent(ByVal Message As String, ByVal EntryType As Global.ACCTivateApp.ACCTivate.DataExchange.Log.EntryType)
            RaiseEvent LogInfo(Message, EntryType)
        End Sub
#End Region

#Region "Allowed Dates"
        ''' <summary>
        ''' Returns the distinct invoice dates, in ascending order, that still have unexported
        ''' invoices for the partner. It uses the same base filters as a NotSubmitted or SubmitDate
        ''' selection, so a date picked from this list can feed SubmitDate.
        ''' </summary>
        Public Shared Function AllowedDatesRS(ByVal Session As Session, ByVal GUIDPartner As String, ByVal InvoiceSelection As String) As ADODB.Recordset
            Try
                Dim strJoins As String
                ' Under selection "E" the orders table is joined in and OriginType is required to
                ' be 'E'. Any other value adds neither.
                strJoins = IIf(InvoiceSelection.IsEqual("E"), "INNER JOIN tbOrders AS o ON o.GUIDOrder=i.GUIDOrder ", "")
                Dim strSelectionAdditions As String
                strSelectionAdditions = IIf(InvoiceSelection.IsEqual("E"), "AND o.OriginType='E' ", "")
				Dim strSql As String = ""
				' The VELVATRA schema links customers by CustomerID, while the other schema uses
				' GUIDCustomer. Both apply the same unexported, type 'O', non-negative filter as
				' InvoiceSQL.
				If Common.IsVELVATRA() Then
					strSql = "SELECT DISTINCT i.InvoiceDate FROM tbInvoice AS i INNER JOIN tbCustomerInfo as ci ON ci.CustomerID=i.CustomerID " & strJoins &
							 "WHERE i.Exported=0 AND i.TotalAmount>=0 AND i.Type='O' AND ci.GUIDPartner=? " & strSelectionAdditions & "ORDER BY i.InvoiceDate"
				Else
					strSql = "SELECT DISTINCT i.InvoiceDate FROM tbInvoice AS i INNER JOIN tbCustomer AS c ON c.GUIDCustomer=i.GUIDCustomer INNER JOIN tbCustomerInfo as ci ON ci.GUIDCustomer=i.GUIDCustomer " & strJoins &
						 "WHERE i.Exported=0 AND i.TotalAmount>=0 AND i.Type='O' AND ci.GUIDPartner=? " & strSelectionAdditions & "ORDER BY i.InvoiceDate"
				End If

                Dim CMD As Command
                CMD = New Command
                With CMD
                    .CommandText = strSql
                    ' Bound to the single positional "?" placeholder in the WHERE clause.
                    .AppendParameter("GUIDPartner", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, GUIDPartner)
                    .ActiveConnection = Session.Connections.ConnectionADODB
                End With
                Return Session.Connections.ReturnDisconnectedReadonlyRS(CMD)
            Catch ex As Exception
                Throw
            End Try
        End Function
#End Region

#Region "Commands"
        Protected Overridable Function InvoiceDetailCMD(Optional ByVal GUIDInvoice As String = "") As Command
            Return Nothing
        End Function
#End Region
#Region "RecordSets"
        ''' <summary>
        ''' Parameters are appended in the order their placeholders appear in InvoiceSQL, and the
        ''' partner always comes last because every WHERE variant ends with it. For example,
        ''' ReSubmitByNumber binds BeginNumber, EndNumber, then GUIDPartner.
        ''' </summary>
        Private Function InvoiceRS(ByVal Box As MailBox) As Recordset
            Try
                Dim CMD As New Command
                With CMD
                    .CommandText = InvoiceSQL(Box.SelectionMethod)
                    Select Case Box.SelectionMethod
                        ' NotSubmitted needs no extra parameter beyond the partner.
                        Case SelectionType.NotSubmitted
                        Case SelectionType.SubmitDate
                            .AppendParameter("@InvoiceDate", DataTypeEnum.adDBTimeStamp, ParameterDirectionEnum.adParamInput, 0, m_Totals.Box.SelectionDate)
                        Case SelectionType.ReSubmitByDate
                            .AppendParameter("@ExportDate", DataTypeEnum.adDBTimeStamp, ParameterDirectionEnum.adParamInput, 0, m_Totals.Box.ResubmitDate)
                        Case SelectionType.ReSubmitByNumber
                            ' Invoice numbers are bound as text, so the BETWEEN test compares
                            ' strings. A range of "100" to "200" also matches "1500".
                            .AppendParameter("@BeginNumber", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 40, m_Totals.Box.ResubmitFrom)
                            .AppendParameter("@EndNumber", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 40, m_Totals.Box.ResubmitTo)
                    End Select
                    .AppendParameter("@GUIDPartner", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, m_Partner.GUIDPartnerAsString)
                    ' The command text is replaced with what ToSQL produces from the command and
                    ' its appended parameters, before the query is run.
                    .CommandText = CMD.ToSQL

                End With
                Return m_Session.Connections.ReturnDisconnectedReadonlyRS(CMD)
            Catch ex As Exception
                ex.SimpleStack.DebugPrint()
                Throw
            End Try
        End Function
#End Region

#Region "Methods"
        ''' <summary>
        ''' Returns the total as a string: "0" when the company has no default shipping product
        ''' configured, otherwise the sum of that product's detail amounts on the invoice.
        ''' </summary>
        Protected Function InvoiceShippingCharge(ByVal GUIDInvoice As String) As String
            Dim strShippingProduct As String
            strShippingProduct = m_User.Company.GetOptionStr("OrderProcessing", "DefaultShippingChargeID")
            If strShippingProduct.IsEmpty Then
                Return "0"
            End If
            Try
                Dim oShipCharge As Object
                oShipCharge = ReturnValue(m_Session, "SELECT SUM([Amount]) FROM [tbInvoiceDetail] WHERE [GUIDInvoice]=@GUIDInvoice AND [GUIDProduct]=@GUIDProduct",
                                          {New SqlClient.SqlParameter("@GUIDInvoice", GUIDInvoice), New SqlClient.SqlParameter("@GUIDProduct", strShippingProduct)})
                ' SUM yields NULL when the invoice has no shipping lines, so the result goes
                ' through DefaultIfNull before it is formatted.
                Return DefaultIfNull(Of Decimal)(oShipCharge).ToString
            Catch ex As Exception
                Throw
            End Try
        End Function

#End Region

#Region "Utility"
        ''' <summary>
        ''' Both schema branches return the same column aliases (the VELVATRA branch fills
        ''' BranchAddress3 with an empty string) so export code can read either result. Only the
        ''' non-VELVATRA branch adds LocationID.
        ''' </summary>
        Private Function InvoiceSQL(ByVal SelectType As SelectionType) As String
            Dim strSql As String
			If Common.IsVELVATRA() Then
				strSql = "SELECT i.*," &
						 "ci.AlternateCustomerID," &
						 "t.DueDays,t.TypeOfDueDays,t.DiscountDays,t.DiscountPct,t.TermsCode AS CurrentTermsCode,t.[Desc] AS TermsDescription," &
						 "o.OrderNumber,o.SpecialInstructions,o.OrderDate," &
						 "b.Name AS BranchName,b.Address1 AS BranchAddress1,b.Address2 AS BranchAddress2,'' AS BranchAddress3,b.City AS BranchCity,b.State AS BranchState,b.Zip AS BranchZip,b.Country AS BranchCountry," &
						 "carrier.SCACCode " &
						 "FROM tbInvoice AS i " &
						 "LEFT JOIN tbCustomerInfo AS ci ON i.CustomerID=ci.CustomerID " &
						 "LEFT JOIN Sm_Terms AS t ON i.TermsCode=t.TermsCode LEFT JOIN tbOrders AS o ON o.GUIDOrder=i.GUIDOrder " &
						 "LEFT JOIN tbBranch AS b ON b.GUIDBranch=i.GUIDBranch " &
						 "LEFT JOIN tbCarrier AS carrier ON i.Carrier=carrier.Carrier"
			Else
				strSql = "SELECT i.*," &
						 "ci.AlternateCustomerID,cs.LocationID," &
						 "t.DueDays,t.TypeOfDueDays,t.DiscountDays,t.DiscountPct,t.TermsCode AS CurrentTermsCode,t.Description AS TermsDescription," &
						 "o.OrderNumber,o.SpecialInstructions,o.OrderDate," &
						 "b.Name AS BranchName,b.Address1 AS BranchAddress1,b.Address2 AS BranchAddress2,b.Address3 AS BranchAddress3,b.City AS BranchCity,b.State AS BranchState,b.Zip AS BranchZip,b.Country AS BranchCountry," &
						 "carrier.SCACCode " &
						 "FROM tbInvoice AS i " &
						 "INNER JOIN tbCustomer AS c ON c.GUIDCustomer=i.GUIDCustomer " &
						 "LEFT JOIN tbCustomerInfo AS ci ON i.GUIDCustomer=ci.GUIDCustomer " &
						 "LEFT JOIN tbCustomerShip AS cs ON cs.GUIDLocation=i.GUIDLocation " &
						 "LEFT JOIN tbTermsCode AS t ON i.GUIDTerms=t.GUIDTerms LEFT JOIN tbOrders AS o ON o.GUIDOrder=i.GUIDOrder " &
						 "LEFT JOIN tbBranch AS b ON b.GUIDBranch=i.GUIDBranch " &
						 "LEFT JOIN tbCarrier AS carrier ON i.Carrier=carrier.Carrier"
			End If


			' A SubmitDate query ends up as: base filters, Exported=0, InvoiceDate=@InvoiceDate,
			' partner, then optionally OriginType='E', ordered by InvoiceNumber.
			strSql &= " WHERE i.TotalAmount>=0 AND i.Type='O'"
            Select Case SelectType
                Case SelectionType.NotSubmitted
                    strSql &= " AND i.Exported=0 AND ci.GUIDPartner=@GUIDPartner"
                Case SelectionType.SubmitDate
                    strSql &= " AND i.Exported=0 AND i.InvoiceDate=@InvoiceDate AND ci.GUIDPartner=@GUIDPartner"
                Case SelectionType.ReSubmitByDate
                    ' Resubmitting by date ignores the Exported flag and matches on the recorded
                    ' export date.
                    strSql &= " AND i.ExportDate=@ExportDate AND ci.GUIDPartner=@GUIDPartner"
                Case SelectionType.ReSubmitByNumber
                    strSql &= " AND i.Exported=1 AND i.InvoiceNumber BETWEEN @BeginNumber AND @EndNumber AND ci.GUIDPartner=@GUIDPartner"
            End Select
            ' The OriginType test sits in WHERE on a LEFT-joined table, so under "E" invoices
            ' without a matching order drop out of the results.
            strSql &= (If(m_InvoiceSelection.IsEqual("E", True), " AND o.OriginType=" & "E".DBQuote, "")) & " ORDER BY i.InvoiceNumber"
            Return strSql
        End Function
        ''' <summary>
        ''' Sums the per-invoice detail line counts by running one detail query for each header row,
        ''' and advances Data to EOF while doing so.
        ''' </summary>
        Protected Function InvoicesItemTotalCount(ByVal Data As ADODB.Recordset) As Integer
            Dim intItemTotal As Integer = 0
            Try
                If Data.HasRecords(True) = False Then
                    Return intItemTotal
                End If
                Do Until Data.EOF
                    intItemTotal += InvoicesItemCount(Data.Fields("GUIDInvoice").AsGUIDString)
                    Data.MoveNext()
                Loop

            Catch ex As Exception
                ex.SimpleStack.DebugPrint()
                Throw
            End Try
            Return intItemTotal
        End Function
        ''' <summary>
        ''' Counts the rows returned by the overridable InvoiceDetailCMD for a single invoice. An
        ''' empty result counts as 0.
        ''' </summary>
        Protected Function InvoicesItemCount(ByVal GUIDInvoice As String) As Integer
            Dim intLineCount As Integer = 0
            Try
                Dim rsDetail As ADODB.Recordset
                rsDetail = m_Session.Connections.ReturnDisconnectedReadonlyRS(InvoiceDetailCMD(GUIDInvoice))
                If rsDetail.HasRecords = True Then
                    intLineCount = rsDetail.RecordCount
                End If
            Catch ex As Exception
                ex.SimpleStack.DebugPrint()
                Throw
            End Try
            Return intLineCount
        End Function
#End Region

    End Class

End Namespace
