' Wraps one EDI partner transaction row (tbEDIPartnerTransactionDataRow) together with a hashtable
' of named options, and persists both. The constructors build on each other: the default one
' creates an empty row with basic defaults, the partner one sets the partner, transaction ID and
' app codes, and the copy one then overlays another transaction's settings. Setting TransactionID
' clears the options and seeds that type's defaults, so option values must be assigned after it.
' SaveItem writes the row and then syncs the option rows to match the hashtable. MailBoxExpanded
' resolves mailbox settings from transaction, partner and system levels.
Imports ACCTivateApp.ACCTivate.EDI
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.EDI
    Public Class EDITransaction
        ''' <summary>
        ''' Backing data row that every scalar property reads and writes directly. Options live
        ''' separately in m_Options and reach the database only through SaveItem.
        ''' </summary>
        Private _record As tbEDIPartnerTransactionDataRow
        ''' <summary>
        ''' Builds a fresh row. Its MenuName "&lt;unknown&gt;" is non-blank, so the MenuName
        ''' property returns it instead of the per-ID fallback names.
        ''' </summary>
        Sub New()
            Me.New(New tbEDIPartnerTransactionDataRow)
            UsageIndicator = "P"
            _record("Enabled") = 1
            _record("MenuName") = "<unknown>"
            _record("MenuOrder") = 0
            OurAppCode = ""
            PartnerAppCode = ""
        End Sub
        ''' <summary>
        ''' Runs the partner constructor first, which seeds the default options for the ID. The
        ''' copied options are then written over those defaults. Keys that exist only among the
        ''' defaults stay in place.
        ''' </summary>
        Sub New(ByVal CopyOf As EDITransaction, ByVal ForPartner As EDIPartner, ByVal CompanyID As String)
            Me.New(ForPartner, CopyOf.TransactionID, CompanyID)
            GUIDPartner = ForPartner.PartnerGUID
            ' The partner constructor already set this same ID, so the setter exits early and the
            ' defaults are not cleared again.
            TransactionID = CopyOf.TransactionID
            MailBoxPath = CopyOf.MailBoxPath
            MailBoxFileMask = CopyOf.MailBoxFileMask
            MailBoxFileExt = CopyOf.MailBoxFileExt
            UsageIndicator = CopyOf.UsageIndicator
            Enabled = CopyOf.Enabled
            OurAppCode = CompanyID
            PartnerAppCode = ForPartner.PartnerID
            _record("MenuName") = TransactionTypeName.Item(TransactionID)
            ' Val turns the numeric transaction code into the sort order, so "850" gives 850. A
            ' code with no leading digits gives 0.
            _record("MenuOrder") = Val(TransactionID)
            For Each sKey As String In CopyOf.Options.Keys
                Me.OptionItem(sKey) = CopyOf.OptionItem(sKey)
            Next
        End Sub
        ''' <summary>
        ''' TransactionID is assigned after Me.New so its setter seeds the options for this type.
        ''' OrderType is set last because the TransactionID setter clears every option, including
        ''' OrderType.
        ''' </summary>
        Sub New(ByVal ForPartner As EDIPartner, ByVal TransactionID As String, CompanyID As String)
            Me.New
            GUIDPartner = ForPartner.GUIDPartner
            Me.TransactionID = TransactionID
            OurAppCode = CompanyID
            PartnerAppCode = ForPartner.PartnerID
            _record("MenuName") = TransactionTypeName.Item(TransactionID)
            _record("MenuOrder") = Val(TransactionID)
            If ForPartner.IsTeamOne AndAlso TransactionID.IsEqual("850", True) Then OrderType = "S" : OrderTypeWhenError = "S"
        End Sub
        Sub New(ByVal TransactionRecord As tbEDIPartnerTransactionDataRow)
            _record = TransactionRecord
        End Sub
        ''' <summary>
        ''' Saves the row, then makes the option rows for this transaction match m_Options. Stale
        ''' labels are deleted and current ones are upserted. For example, with options {A,B} and
        ''' stored rows {A,C}, C is deleted, A is updated and B is inserted.
        ''' </summary>
        Sub SaveItem(Session As Session)
            ' A GUID is assigned before anything is written, because the row and every option row
            ' are keyed on it.
            If GUIDPartnerTransaction = Guid.Empty Then GUIDPartnerTransaction = System.Guid.NewGuid
            TransactionRecord.UpdateDatabase(Session.Connections)

            ' Quoted option labels for the NOT IN list. When there are no options the array is
            ' empty, the NOT IN clause is dropped, and every option row for this transaction is
            ' deleted.
            Dim sKeysArray() As String = New String(m_Options.Count - 1) {}
            m_Options.Keys.CopyTo(sKeysArray, 0)
            For ndx = 0 To sKeysArray.GetLength(0) - 1
                sKeysArray(ndx) = DBQuote(sKeysArray(ndx), True)
            Next
            Dim sSQL = "DELETE FROM [tbEDIPartnerTransactionOption] WHERE [GUIDPartnerTransaction]=" & DBQuote(GUIDPartnerTransaction.AsString, False) & _
                If(sKeysArray.GetLength(0) = 0, "", " AND [OptionLabel] NOT IN(" & String.Join(",", sKeysArray) & ")")
            Session.Connections.ExecuteADODotNetCommand(sSQL)

            For Each entry As DictionaryEntry In m_Options
                ' Per-option upsert. The UPDATE runs under a SERIALIZABLE hint inside a
                ' transaction, and if it touched no rows the option is inserted with a new
                ' server-side GUID.
                sSQL = "BEGIN TRAN UPDATE [tbEDIPartnerTransactionOption] WITH (SERIALIZABLE) SET [OptionValue]=" & DBQuote(CStr2(entry.Value), True) & _
                " WHERE [GUIDPartnerTransaction]=" & DBQuote(GUIDPartnerTransaction.AsString, False) & _
                " AND [OptionLabel]=" & DBQuote(CStr2(entry.Key), True) & _
                " IF @@ROWCOUNT=0 INSERT [tbEDIPartnerTransactionOption]([GUIDPartnerTransactionOption],[GUIDPartnerTransaction],[OptionLabel],[OptionValue])" & _
                                 "VALUES(NEWID()," & DBQuote(GUIDPartnerTransaction.AsString, False) & "," & _
                DBQuote(CStr2(entry.Key), True) & "," & DBQuote(CStr2(entry.Value), True) & ") COMMIT TRAN"
                Session.Connections.ExecuteADODotNetCommand(sSQL)
            Next
        End Sub

        Public ReadOnly Property TransactionRecord As tbEDIPartnerTransactionDataRow
            Get
                TransactionRecord = _record
            End Get
        End Property
        Public Property GUIDPartnerTransaction As Guid
            Get
                Return ToGuid(_record.GUIDPartnerTransaction)
            End Get
            Set(value As Guid)
                _record.GUIDPartnerTransaction = value.AsString
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the same GUIDPartner column as the GUIDPartner property.
        ''' </summary>
        Public Property PartnerGUID As Guid
            Get
                Return ToGuid(_record.GUIDPartner)
            End Get
            Set(value As Guid)
                _record.GUIDPartner = value.AsString
            End Set
        End Property
        Public Property GUIDPartner As Guid
            Get
                Return ToGuid(_record.GUIDPartner)
            End Get
            Set(value As Guid)
                _record.GUIDPartner = value.AsString
            End Set
        End Property
        ''' <summary>
        ''' Changing the ID discards all current options and seeds defaults for 850, 856, 861, 810
        ''' and 940. Any other ID, including 997, starts with no options. Assigning the ID it
        ''' already has returns before anything is cleared.
        ''' </summary>
        Public Property TransactionID As String
            Get
                TransactionID = _record.TransactionID
            End Get
            Set(value As String)
                If _record.TransactionID.IsEqual(value, True) Then Exit Property
                m_Options.Clear()
                _record.TransactionID = value
                Select Case value
                    Case "850"
                        Me.OptionItem("ProductSearchOrder") = "CustomerProductID=@EDI_BP,ProductID=@EDI_VP,UPC=@EDI_UP,AlternateProductID=@EDI_VP"
                        Me.OptionItem("ShipToDistributionCenter") = "True"
                        Me.OptionItem("IgnoreUOM") = "False"

                    Case "856" 'Adv Ship Notice
                        Me.OptionItem("IncludeSSCCAI") = "True"
                        Me.OptionItem("ShipmentStructure") = "0001"

                    Case "861"  'Rcv Ship Notice
                        Me.OptionItem("IssueType") = ""
                        Me.OptionItem("IssueStatusCodeBefore") = ""
                        Me.OptionItem("IssueStatusCodeAfter") = ""

                    Case "810"  'Invoice
                        Me.OptionItem("InvoiceSelection") = "E"

                    Case "940"
                        Me.OptionItem("FilterOrdersByWorkFlow") = ""
                        Me.OptionItem("OrderWorkflowStatus") = ""
                        Me.OptionItem("SendKitComponents") = "False"

                    Case "997"
                End Select
            End Set
        End Property
        Public Property MailBoxPath As String
            Get
                MailBoxPath = _record.MailBoxPath
            End Get
            Set(value As String)
                _record.MailBoxPath = value
            End Set
        End Property
        ''' <summary>
        ''' Trailing dots are stripped, so "ORD." is stored as "ORD".
        ''' </summary>
        Public Property MailBoxFileMask As String
            Get
                MailBoxFileMask = _record.MailBoxFileMask
            End Get
            Set(value As String)
                _record.MailBoxFileMask = value.TrimEnd(New Char() {"."c})
            End Set
        End Property
        ''' <summary>
        ''' Leading dots are stripped, so ".edi" is stored as "edi".
        ''' </summary>
        Public Property MailBoxFileExt As String
            Get
                MailBoxFileExt = _record.MailBoxFileExt
            End Get
            Set(value As String)
                _record.MailBoxFileExt = value.TrimStart(New Char() {"."c})
            End Set
        End Property
        ''' <summary>
        ''' Builds the mailbox location for this transaction. Each of path, mask and extension is
        ''' passed through IfEmpty in order: this transaction's value, then the partner's, then the
        ''' System partner's. Incoming transactions use the partner and system In settings and
        ''' Mailbox_ExpandIn; all others use the Out settings and Mailbox_ExpandOut.
        ''' </summary>
        Public Function MailBoxExpanded(ByVal EDIObj As EDIShared, ByVal Partner As EDIPartner, ByVal System As EDIPartner, _
            Optional ByVal AsSample As Boolean = False) _
        As String
            ' The sample placeholder is passed only on the outgoing branch. Incoming expansion
            ' never receives it.
            Dim SampleYear = If(AsSample, "00000000", "")
            ' Global.System is needed here because the parameter named System hides the System
            ' namespace inside this method. Until the partner GUID is set, a placeholder message
            ' is returned instead of a path.
            If GUIDPartner.Equals(Global.System.Guid.Empty) Then Return "<partner must first be saved>"
            If Incoming = True Then
                Return EDIObj.Mailbox_ExpandIn(IfEmpty(MailBoxPath, IfEmpty(Partner.MailBoxInPath, System.MailBoxInPath)),
                                       IfEmpty(MailBoxFileMask, IfEmpty(Partner.MailBoxInFileMask, System.MailBoxInFileMask)),
                                       IfEmpty(MailBoxFileExt, IfEmpty(Partner.MailBoxInFileExt, System.MailBoxInFileExt)),
                                       Partner.PartnerID, TransactionID, System)
            Else
                Return EDIObj.Mailbox_ExpandOut(IfEmpty(MailBoxPath, IfEmpty(Partner.MailBoxOutPath, System.MailBoxOutPath)),
                                       IfEmpty(MailBoxFileMask, IfEmpty(Partner.MailBoxOutFileMask, System.MailBoxOutFileMask)),
                                       IfEmpty(MailBoxFileExt, IfEmpty(Partner.MailBoxOutFileExt, System.MailBoxOutFileExt)),
                                       Partner.PartnerID, TransactionID, SampleYear, System)
            End If
        End Function
        ''' <summary>
        ''' Direction depends only on whether the transaction ID appears in
        ''' TransactionType.IncomingTypes, and this decides which mailbox settings MailBoxExpanded
        ''' uses.
        ''' </summary>
        Public ReadOnly Property Incoming As Boolean
            Get
                Return TransactionID.IsIn(TransactionType.IncomingTypes)
            End Get
        End Property
        Public Property UsageIndicator As String
            Get
                UsageIndicator = _record.UsageIndicator
            End Get
            Set(value As String)
                _record.UsageIndicator = value
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Enabled = _record.Enabled
            End Get
            Set(value As Boolean)
                _record.Enabled = value
            End Set
        End Property
        ''' <summary>
        ''' A non-blank stored name wins. Otherwise a built-in name is chosen by transaction ID, and
        ''' an unlisted ID gets a placeholder. For example, a blank name with ID "945" yields
        ''' "Warehouse Shipment".
        ''' </summary>
        Public ReadOnly Property MenuName As String
            Get
                If _record.MenuName.Trim.Length > 0 Then
                    Return _record.MenuName
                End If
                Select Case _record.TransactionID
                    Case "810" : Return "Customer Invoice"
                    Case "850" : Return "Customer Purchase Order"
                    Case "855" : Return "Customer Order Acknowledgement"
                    Case "856" : Return "Customer Advance Ship Notice"
                    Case "940" : Return "Warehouse Order"
                    Case "945" : Return "Warehouse Shipment"
                    Case "997" : Return "Functional Acknowledgement"
                End Select
                Return "<no menu name defined>"
            End Get
        End Property
        Public ReadOnly Property MenuOrder As Object
            Get
                Return _record.MenuOrder
            End Get
        End Property
        Public Property OurAppCode As String
            Get
                Return _record.OurAppCode
            End Get
            Set(value As String)
                _record.OurAppCode = value
            End Set
        End Property
        Public Property PartnerAppCode As String
            Get
                Return _record.PartnerAppCode
            End Get
            Set(value As String)
                _record.PartnerAppCode = value
            End Set
        End Property
        ''' <summary>
        ''' A missing option is read as an empty string before the AsBoolean conversion.
        ''' </summary>
        Public Function Option_IsTrue(ByVal OptionName As String) As Boolean
            Return OptionItem(OptionName).AsBoolean
        End Function
        ''' <summary>
        ''' Default indexer over the options hashtable. Reading a missing key returns an empty
        ''' string instead of throwing, and writing either replaces an existing key or adds a new
        ''' one. Key lookup uses the Hashtable default comparer, so it is case-sensitive.
        ''' </summary>
        Default Public Property OptionItem(ByVal Key As String) As String
            Get
                If [Options].ContainsKey(Key) Then Return CStr2([Options].Item(Key)) Else Return ""
            End Get
            Set(ByVal value As String)
                If [Options].ContainsKey(Key) Then
                    [Options].Item(Key) = value
                Else
                    [Options].Add(Key, value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Option store shared by OptionItem, the named option properties, SaveItem and the
        ''' TransactionID setter, which clears it.
        ''' </summary>
        Private m_Options As New Hashtable
        ''' <summary>
        ''' Assigning this replaces the whole store. SaveItem then saves exactly the new table's
        ''' entries and deletes any stored labels not in it.
        ''' </summary>
        Public Property [Options] As Hashtable
            Get
                [Options] = m_Options
            End Get
            Set(ByVal value As Hashtable)
                m_Options = value
            End Set
        End Property

        ''' <summary>
        ''' This and the following named properties are thin views over individual option keys. They
        ''' are saved with the other options and are wiped whenever TransactionID changes.
        ''' </summary>
        Public Property OrderType As String
            Get
                Return OptionItem("OrderType")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("OrderType") Then
                m_Options("OrderType") = value
                Else: m_Options.Add("OrderType", value)
                End If
            End Set
        End Property
        Public Property OrderTypeWhenError As String
            Get
                Return OptionItem("OrderTypeWhenError")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("OrderTypeWhenError") Then
                    m_Options("OrderTypeWhenError") = value
                Else : m_Options.Add("OrderTypeWhenError", value)
                End If
            End Set
        End Property
        Public Property NewProductID As String
            Get
                Return OptionItem("NewProductID")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("NewProductID") Then
                m_Options("NewProductID") = value
                Else: m_Options.Add("NewProductID", value)
                End If
            End Set
        End Property
        Public Property NewProductClassID As String
            Get
                Return OptionItem("NewProductClassID")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("NewProductClassID") Then
                m_Options("NewProductClassID") = value
                Else: m_Options.Add("NewProductClassID", value)
                End If
            End Set
        End Property
        Public Property NewProductCostMethod As String
            Get
                Return OptionItem("NewProductCostMethod")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("NewProductCostMethod") Then
                m_Options("NewProductCostMethod") = value
                Else: m_Options.Add("NewProductCostMethod", value)
                End If
            End Set
        End Property
        Public Property NewProductType As String
            Get
                Return OptionItem("NewProductType")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("NewProductType") Then
                m_Options("NewProductType") = value
                Else: m_Options.Add("NewProductType", value)
                End If
            End Set
        End Property
        Public Property NewProductControlType As String
            Get
                Return OptionItem("NewProductControlType")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("NewProductControlType") Then
                m_Options("NewProductControlType") = value
                Else: m_Options.Add("NewProductControlType", value)
                End If
            End Set
        End Property
        Public Property NewProductDescription As String
            Get
                Return OptionItem("NewProductDescription")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("NewProductDescription") Then
                m_Options("NewProductDescription") = value
                Else: m_Options.Add("NewProductDescription", value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Seeded to "E" when the transaction ID is set to 810.
        ''' </summary>
        Public Property InvoiceSelection As String
            Get
                Return OptionItem("InvoiceSelection")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("InvoiceSelection") Then
                m_Options("InvoiceSelection") = value
                Else: m_Options.Add("InvoiceSelection", value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Reads the option through AsBoolean. It is seeded as "True" when the transaction ID is
        ''' set to 850.
        ''' </summary>
        Public Property ShipToDistributionCenter As Boolean
            Get
                Return OptionItem("ShipToDistributionCenter").AsBoolean
            End Get
            Set(ByVal value As Boolean)
                Dim sValue = If(value, "True", "False")
                If m_Options.ContainsKey("ShipToDistributionCenter") Then
                    m_Options("ShipToDistributionCenter") = value
                Else
                    m_Options.Add("ShipToDistributionCenter", value)
                End If
            End Set
        End Property
    End Class ' EDITransaction
End Namespace
