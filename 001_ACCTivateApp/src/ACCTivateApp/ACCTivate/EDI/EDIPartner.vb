' Wraps one EDI trading-partner database row and exposes its columns as properties, trimming
' trailing spaces, trailing backslashes or leading dots as values pass through. Beside the row,
' the class keeps an option table of label/value pairs and a dictionary of EDITransaction objects,
' and it pushes a changed partner ID or a newly assigned GUID down to each of those transactions.
' The constructors either wrap an existing row, seed a blank partner from the system partner, or
' clone another partner under new names. SaveItem works in a fixed order: it assigns a GUID if one
' is missing, writes the row, saves each transaction, then prunes and upserts the option rows.
Option Explicit On
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate.Tables
#Region "[ CLASS: tbEDIPartner ]"
Namespace ACCTivateApp.ACCTivate.EDI

    Public Class EDIPartner
        Public Const PartnerID_MaxLength As Integer = 15

        ''' <summary>
        ''' The backing row behind almost every property; each constructor assigns it before any
        ''' property is touched.
        ''' </summary>
        Private _record As tbEDIPartnerDataRow
        ReadOnly Property PartnerRecord As tbEDIPartnerDataRow

            Get
                Return _record
            End Get
        End Property

        ''' <summary>
        ''' PartnerGUID, GUIDPartner and GUIDPartnerAsString all read and write the same string
        ''' column, so a change through one is seen by the other two.
        ''' </summary>
        Property PartnerGUID As Guid
            Get
                Return ToGuid(_record.GUIDPartner)
            End Get
            Set(value As Guid)
                _record.GUIDPartner = value.AsString
            End Set
        End Property

        Property GUIDPartner As Guid
            Get
                Return ToGuid(_record.GUIDPartner)
            End Get
            Set(value As Guid)
                _record.GUIDPartner = value.AsString
            End Set
        End Property

#Region "NEW STYLE PROPERTIES"


        ''' <summary>
        ''' Gives the column text as stored, with no Guid conversion; SaveItem uses it to build its
        ''' SQL filters.
        ''' </summary>
        Property GUIDPartnerAsString As String
            Get
                Return _record.GUIDPartner
            End Get
            Set(value As String)
                _record.GUIDPartner = value
            End Set
        End Property

        Property PartnerIDQualifier As String
            Get
                ' TrimEnd drops trailing padding, so a stored "ZZ  " reads back as "ZZ"; the
                ' setter writes the value untrimmed.
                Return _record.PartnerIDQualifier.TrimEnd
            End Get
            Set(value As String)
                _record.PartnerIDQualifier = value
            End Set
        End Property

        Property PartnerID As String
            Get
                Return _record.PartnerID.TrimEnd
            End Get
            Set(value As String)
                ' Setting the ID also rewrites PartnerAppCode on every transaction already in
                ' TransactionInfo, or writes a fixed code when IsTeamOne is true. Transactions
                ' added later are not touched. TransactionInfo must already exist, which each
                ' constructor that assigns PartnerID ensures by running Me.New() first.
                _record.PartnerID = value
                For Each trx As EDITransaction In TransactionInfo.Values
                    trx.PartnerAppCode = If(IsTeamOne = True, "TeamOne", value)
                Next
            End Set
        End Property

        ReadOnly Property IsSystemPartner As Boolean
            Get
                Return _record.GUIDPartner.IsEqual("{92DE5A66-EF96-4836-AF4E-0022146294CC}", True)
            End Get
        End Property

        ReadOnly Property IsTeamOne As Boolean
            Get
                ' Compares the row's GUID with the shared constant; the PartnerID setter uses this
                ' to choose the app code.
                Return _record.GUIDPartner.IsEqual(EDIShared.EDI_GUID_GUIDNCR.AsString, True)
            End Get
        End Property

        Property PartnerName As String
            Get
                Return _record.PartnerName
            End Get
            Set(value As String)
                _record.PartnerName = value
            End Set
        End Property

        Property PartnerType As String
            Get
                Return _record.PartnerType
            End Get
            Set(value As String)
                _record.PartnerType = value
            End Set
        End Property

        Property PartnerVendorID As String
            Get
                Return _record.PartnerVendorID
            End Get
            Set(value As String)
                _record.PartnerVendorID = value
            End Set
        End Property

        Property OurIDQualifier As String
            Get
                Return _record.OurIDQualifier.TrimEnd
            End Get
            Set(value As String)
                _record.OurIDQualifier = value
            End Set
        End Property

        Property OurID As String
            Get
                Return _record.OurID.TrimEnd
            End Get
            Set(value As String)
                _record.OurID = value
            End Set
        End Property

        Property Usage As String
            Get
                Return _record.Usage
            End Get
            Set(value As String)
                _record.Usage = value
            End Set
        End Property

        Property InBoxPath As String
            Get
                Return _record.MailBoxInPath
            End Get
            Set(value As String)
                _record.MailBoxInPath = value
            End Set
        End Property

        Property OutBoxPath As String
            Get
                Return _record.MailBoxOutPath
            End Get
            Set(value As String)
                _record.MailBoxOutPath = value
            End Set
        End Property

        Property ConsolidateShipments As Boolean
            Get
                Return _record.ConsolidateShipments
            End Get
            Set(value As Boolean)
                _record.ConsolidateShipments = value
            End Set
        End Property

        ''' <summary>
        ''' Held only in memory, not in the row, so SaveItem does not persist it.
        ''' </summary>
        Dim m_HasTransactions As Boolean
        Property HasTransactions As Boolean
            Get
                Return m_HasTransactions
            End Get
            Set(value As Boolean)
                m_HasTransactions = value
            End Set
        End Property

        Property ICN As Object
            Get
                Return _record.ICN
            End Get
            Set(value As Object)
                _record.ICN = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the alternate format only when that option reads as true, otherwise "TAB".
        ''' Reading also removes any TabDelimited key from the option table, so the next SaveItem
        ''' deletes that option row from the database.
        ''' </summary>
        Property FileFormat As String
            Get
                If Option_IsTrue("NCR") = True Then Return "NCR"
                If m_Options.ContainsKey("TabDelimited") = True Then
                    m_Options.Remove("TabDelimited")
                    Return "TAB"
                End If
                Return "TAB"
            End Get
            Set(value As String)
                ' Only the alternate format name, in any letter case, stores its option as "True".
                ' Any other value, for example "TAB", removes that option so the getter falls back
                ' to "TAB".
                If value.IsEqual("NCR", True) = True Then
                    Me("NCR") = "True"
                Else
                    If m_Options.ContainsKey("NCR") = True Then m_Options.Remove("NCR")
                End If
            End Set
        End Property

        Property MailBoxInPath As String
            Get
                ' Trailing backslashes are stripped on both read and write, so "C:\EDI\In\" is
                ' stored and returned as "C:\EDI\In", without a final separator.
                Return _record.MailBoxInPath.TrimEnd("\"c)
            End Get
            Set(value As String)
                _record.MailBoxInPath = value.TrimEnd("\"c)
            End Set
        End Property

        Property MailBoxInFileMask As String
            Get
                Return _record.MailBoxInFileMask
            End Get
            Set(value As String)
                ' The mask loses trailing dots and the extension loses leading dots. For example,
                ' mask "PO." with extension ".edi" is kept as "PO" and "edi", so neither field
                ' holds the dot between them.
                _record.MailBoxInFileMask = value.TrimEnd("."c)
            End Set
        End Property

        Property MailBoxInFileExt As String
            Get
                Return _record.MailBoxInFileExt.TrimStart("."c)
            End Get
            Set(value As String)
                _record.MailBoxInFileExt = value.TrimStart("."c)
            End Set
        End Property

        Function MailBoxInExpanded(ByVal EDIObj As EDIShared, Optional sys As EDIPartner = Nothing) As String
            ' The fallback arguments are read from sys before IfEmpty runs, so a missing sys is
            ' first taken from EDIObj. Each blank partner value takes the system partner's value.
            If sys Is Nothing Then sys = EDIObj.PartnerRecord_System()
            Return EDIObj.Mailbox_ExpandIn(MailBoxInPath.IfEmpty(sys.MailBoxInPath), MailBoxInFileMask.IfEmpty(sys.MailBoxInFileMask), MailBoxInFileExt.IfEmpty(sys.MailBoxInFileExt), PartnerID, "000", sys)
        End Function

        Property MailBoxOutPath As String
            Get
                Return _record.MailBoxOutPath.TrimEnd("\"c)
            End Get
            Set(value As String)
                _record.MailBoxOutPath = value.TrimEnd("\"c)
            End Set
        End Property

        Property MailBoxOutFileMask As String
            Get
                Return _record.MailBoxOutFileMask
            End Get
            Set(value As String)
                _record.MailBoxOutFileMask = value
            End Set
        End Property

        Property MailBoxOutFileExt As String
            Get
                Return _record.MailBoxOutFileExt.TrimStart("."c)
            End Get
            Set(value As String)
                _record.MailBoxOutFileExt = value.TrimStart("."c)
            End Set
        End Property

        ''' <summary>
        ''' Mirrors MailBoxInExpanded for the outbound mailbox and passes FileStamp through
        ''' unchanged. A missing sys is fetched from EDIObj first, and each empty outbound field
        ''' takes the system partner's value.
        ''' </summary>
        Function MailBoxOutExpanded(ByVal EDIObj As EDIShared, Optional ByVal FileStamp As String = "", Optional sys As EDIPartner = Nothing) As String
            If sys Is Nothing Then sys = EDIObj.PartnerRecord_System()
            Return EDIObj.Mailbox_ExpandOut(MailBoxOutPath.IfEmpty(sys.MailBoxOutPath), MailBoxOutFileMask.IfEmpty(sys.MailBoxOutFileMask), MailBoxOutFileExt.IfEmpty(sys.MailBoxOutFileExt), PartnerID, "000", FileStamp, sys)
        End Function

        Property FTPEnabled As Boolean
            Get
                Return _record.FTPEnabled
            End Get
            Set(value As Boolean)
                _record.FTPEnabled = value
            End Set
        End Property

        Property FTPServiceProvider As String
            Get
                Return _record.EDIServiceProvider
            End Get
            Set(value As String)
                _record.EDIServiceProvider = value
            End Set
        End Property
        Property FTPUser As String
            Get
                Return _record.FTPUser
            End Get
            Set(value As String)
                _record.FTPUser = value
            End Set
        End Property

        Property FTPPassword As String
            Get
                ' The column holds the encrypted form. The getter decrypts and the setter encrypts
                ' with the same key text, so callers of this property only ever handle plain text.
                Return DecryptPassword(_record.FTPPassword, "FTP_PASSWORD_KEY_PLACEHOLDER")
            End Get
            Set(value As String)
                _record.FTPPassword = EncryptPassword(value, "FTP_PASSWORD_KEY_PLACEHOLDER")
            End Set
        End Property

        Property FTPServerIn As String
            Get
                Return _record.FTPServerIn
            End Get
            Set(value As String)
                _record.FTPServerIn = value
            End Set
        End Property

        Property FTPServerOut As String
            Get
                Return _record.FTPServerOut
            End Get
            Set(value As String)
                _record.FTPServerOut = value
            End Set
        End Property

        Function Option_IsTrue(ByVal OptionName As String) As Boolean
            ' Reads through the default property, so an absent option reaches AsBoolean as an
            ' empty string rather than raising an error.
            Return Me(OptionName).AsBoolean(False, False)
        End Function

        ''' <summary>
        ''' The default property, so Me("X") or partner("X") indexes the option table. A missing key
        ''' reads as "" instead of throwing, and a write either overwrites or adds, so a label
        ''' cannot be added twice.
        ''' </summary>
        Default Property OptionItem(ByVal Key As String) As String
            Get
                If Options.ContainsKey(Key) = True Then Return CStr2(Options(Key))
                Return ""
            End Get
            Set(value As String)
                If Options.ContainsKey(Key) = True Then
                    Options(Key) = value
                Else
                    Options.Add(Key, value)
                End If
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Replacing the table swaps m_Options itself, so later indexer reads, the typed option
        ''' properties and SaveItem all use the new table.
        ''' </summary>
        Property Options As Hashtable
            Get
                Return m_Options
            End Get
            Set(value As Hashtable)
                m_Options = value
            End Set
        End Property

        ''' <summary>
        ''' Runs in both base constructors, which the other constructors chain to, so every partner
        ''' starts with these two options; assignments made afterwards overwrite them.
        ''' </summary>
        Private Sub Options_CreateDefaults()
            Me("PackagingOption") = "A"
            Me("StoreAsAlternateCustID") = "False"
        End Sub

        ''' <summary>
        ''' Initialized at declaration so the table exists before any constructor body runs, which
        ''' Options_CreateDefaults depends on.
        ''' </summary>
        Private m_Options As New Hashtable

        ''' <summary>
        ''' Iterated by the PartnerID setter, the GUID stamping in SaveItem and the transaction save
        ''' loop; the copy constructor fills it key for key from the source partner.
        ''' </summary>
        Private m_TransactionInfo As Dictionary(Of String, EDITransaction)
        Property TransactionInfo As Dictionary(Of String, EDITransaction)
            Get
                Return m_TransactionInfo
            End Get
            Set(value As Dictionary(Of String, EDITransaction))
                m_TransactionInfo = value
            End Set
        End Property

        Property StoreAsAlternateCustID() As Boolean
            Get
                Return CBoolean(CStr(Me("StoreAsAlternateCustID")), False, False)
            End Get
            Set(ByVal Val As Boolean)
                Dim NewVal As String = If(Val = True, "True", "False")
                If m_Options.ContainsKey("StoreAsAlternateCustID") = True Then
                    m_Options("StoreAsAlternateCustID") = Val
                Else
                    m_Options.Add("StoreAsAlternateCustID", Val)
                End If
            End Set
        End Property

        Property PackagingOption() As String
            Get
                ' Reads through the indexer, so an absent option returns "". The seeding
                ' constructor relies on IfEmpty("A") to cover that case.
                Return Me("PackagingOption")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("PackagingOption") = True Then
                    m_Options("PackagingOption") = value
                Else
                    m_Options.Add("PackagingOption", value)
                End If
            End Set
        End Property

        Property DefaultCarrier() As String
            Get
                ' No default is seeded for this option, so it reads "" until it is set.
                Return Me("DefaultCarrier")
            End Get
            Set(ByVal value As String)
                If m_Options.ContainsKey("DefaultCarrier") = True Then
                    m_Options("DefaultCarrier") = value
                Else
                    m_Options.Add("DefaultCarrier", value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Creates a blank partner: a new row, an empty transaction dictionary and the default
        ''' options.
        ''' </summary>
        Public Sub New()
            _record = New tbEDIPartnerDataRow
            TransactionInfo = New Dictionary(Of String, EDITransaction)
            Options_CreateDefaults()
        End Sub

        ''' <summary>
        ''' Uses the given row as the backing record; no transactions are created, so the caller
        ''' fills TransactionInfo and Options afterwards.
        ''' </summary>
        Public Sub New(ByVal PartnerRecord As tbEDIPartnerDataRow)
            _record = PartnerRecord
            TransactionInfo = New Dictionary(Of String, EDITransaction)
            Options_CreateDefaults()
        End Sub
        ''' <summary>
        ''' Seeds a new partner from the system partner. Our IDs, qualifier, type, vendor, usage,
        ''' format and ICN are copied, the ID and name get placeholder text, and every mailbox field
        ''' is blanked so that MailBoxInExpanded and MailBoxOutExpanded fall back to the system
        ''' partner's values.
        ''' </summary>
        Public Sub New(ByVal SystemPartner As EDIPartner)
            Me.New()

            OurIDQualifier = SystemPartner.OurIDQualifier
            OurID = SystemPartner.OurID

            PartnerIDQualifier = SystemPartner.PartnerIDQualifier
            PartnerID = "NewPartner"
            PartnerType = SystemPartner.PartnerType
            PartnerName = "New Partner"
            PartnerVendorID = SystemPartner.PartnerVendorID
            Usage = SystemPartner.Usage
            FileFormat = SystemPartner.FileFormat
            MailBoxInPath = ""
            MailBoxInFileMask = ""
            MailBoxInFileExt = ""
            MailBoxOutPath = ""
            MailBoxOutFileMask = ""
            MailBoxOutFileExt = ""
            ICN = SystemPartner.ICN

            ConsolidateShipments = SystemPartner.ConsolidateShipments
            ' Covers a system partner whose packaging option is blank, which keeps the "A"
            ' default.
            PackagingOption = SystemPartner.PackagingOption.IfEmpty("A")
        End Sub
        Public Sub New(ByVal SystemPartner As EDIPartner, ByVal CopyOf As EDIPartner, ByVal CompanyID As String)
            Me.New(SystemPartner)

            Dim MaxLen As Integer
            Dim MaxNameLen As Integer
            Dim OptionLabel As String = ""

            ' Writing 128 "!" characters and reading them back measures how much the row actually
            ' keeps, and Length - 7 leaves room for " (copy)". For example, if the row keeps 15
            ' characters, MaxLen = Min(11, 8) for "ACMEWIDGETS", giving "ACMEWIDG (copy)", which
            ' is exactly 15 characters. The same is done for the name.
            PartnerID = New String("!"c, 128)
            MaxLen = Min(CopyOf.PartnerID.Length, PartnerID.Length - 7)
            PartnerName = New String("!"c, 128)
            MaxNameLen = Min(CopyOf.PartnerName.Length, PartnerName.Length - 7)

            PartnerID = CopyOf.PartnerID.VBLeft(MaxLen) & " (copy)"
            PartnerType = CopyOf.PartnerType
            PartnerName = CopyOf.PartnerName.VBLeft(MaxNameLen) & " (copy)"
            PartnerVendorID = CopyOf.PartnerVendorID
            Usage = CopyOf.Usage
            FileFormat = CopyOf.FileFormat
            MailBoxInPath = CopyOf.MailBoxInPath
            MailBoxInFileMask = CopyOf.MailBoxInFileMask
            MailBoxInFileExt = CopyOf.MailBoxInFileExt
            MailBoxOutPath = CopyOf.MailBoxOutPath
            MailBoxOutFileMask = CopyOf.MailBoxOutFileMask
            MailBoxOutFileExt = CopyOf.MailBoxOutFileExt

            ' Each source option overwrites the same key here, after the seeding above. Keys the
            ' source lacks keep their seeded values, such as the defaults from
            ' Options_CreateDefaults.
            For Each OptionLabel In CopyOf.Options.Keys
                Me(OptionLabel) = CopyOf(OptionLabel)
            Next
            ' Each transaction is built as a new EDITransaction owned by this partner and stored
            ' under the source key, so the copy does not hold the source's transaction objects.
            For Each EDIP In CopyOf.TransactionInfo
                TransactionInfo.Add(EDIP.Key, New EDITransaction(EDIP.Value, Me, CompanyID))
            Next
        End Sub

        Sub SaveItem(ByVal Session As Session)
            Dim sSQL As String
            Dim Keys() As String
            ' A partner without a GUID gets one before anything is written, and its transactions
            ' are stamped with it so that the transaction rows saved below refer to this partner.
            If GUIDPartner = Guid.Empty Then
                GUIDPartner = Guid.NewGuid
                For Each EDIT In Me.TransactionInfo.Values
                    EDIT.GUIDPartner = GUIDPartner
                Next
            End If

            ' The partner row is written before its transactions and options, so those child rows
            ' are saved after the parent.
            PartnerRecord.UpdateDatabase(Session.Connections)

            For Each EDIT In TransactionInfo.Values
                EDIT.SaveItem(Session)
            Next


            ' Builds a quoted list of the current labels and deletes this partner's option rows
            ' whose label is not in it. With labels A and B, the filter adds NOT IN over the two
            ' quoted labels. With an empty table, ReDim Keys(-1) gives a zero-length array, the
            ' NOT IN clause is dropped and every option row of the partner is deleted.
            ReDim Keys(m_Options.Count - 1)
            m_Options.Keys.CopyTo(Keys, 0)
            For E As Integer = 0 To Keys.GetLength(0) - 1
                Keys(E) = Keys(E).DBQuote(True)
            Next
            sSQL = "DELETE FROM [tbEDIPartnerOption] WHERE [GUIDPartner]=" & GUIDPartnerAsString.DBQuote(False) & If(Keys.GetLength(0) = 0, "", " AND [OptionLabel] NOT IN(" & Join(Keys, ",") & ")")
            Session.Connections.ExecuteADODotNetCommand(sSQL)
            Dim OI As DictionaryEntry
            For Each OI In Options
                ' Each option is upserted in its own SQL transaction. The UPDATE runs under
                ' SERIALIZABLE, which holds the key range, so when no row matched, the INSERT with
                ' a fresh NEWID() cannot race another writer adding the same label.
                Dim BeginTran As String = "BEGIN TRAN" &
                                          " UPDATE [tbEDIPartnerOption] WITH (SERIALIZABLE) SET [OptionValue]=" & CStr2(OI.Value).DBQuote(True) &
                                          " WHERE [GUIDPartner]=" & GUIDPartnerAsString.DBQuote(False) &
                                          " AND [OptionLabel]=" & CStr2(OI.Key).DBQuote(True) &
                                          " IF @@ROWCOUNT=0 INSERT [tbEDIPartnerOption]([GUIDPartnerOption],[GUIDPartner],[OptionLabel],[OptionValue])" &
                                          "VALUES(NEWID()," & GUIDPartnerAsString.DBQuote(False) & "," & CStr2(OI.Key).DBQuote(True) & "," & CStr2(OI.Value).DBQuote(True) & ")" &
                                          " COMMIT TRAN"
                sSQL = BeginTran

                Session.Connections.ExecuteADODotNetCommand(sSQL)
            Next

        End Sub

    End Class
End Namespace
#End Region
