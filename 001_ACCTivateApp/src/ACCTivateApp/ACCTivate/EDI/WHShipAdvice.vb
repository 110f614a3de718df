Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.EDI
    ''' <summary>
    ''' Base handler for 945 shipping advice: finds the sending partner, its 945 transaction
    ''' settings and its warehouse list, and reports progress through the FoundItem and LogInfo
    ''' events.
    ''' </summary>
    Public Class WHShipAdvice

        ''' <summary>
        ''' A signature that borrows from the `FormatInfo.ItemSignature' option to ensure that the
        ''' supplier is willing to send the structured information that can be captured.
        ''' </summary>
        Protected Const SIGNATURE_EDI_945 As String = "S" + vbTab + "945" + vbTab

        ''' <summary>
        ''' The initiating instance that has context for the partner being sent through the pipeline into
        ''' the individual pipeline processing class.  This provides access to the ACCTivate main
        ''' applicaiton object instance, opened file collection and dictionary, etc. 
        ''' </summary>
        Protected m_EDI As EDIShared

        Protected m_User As User
        Protected m_Session As Session
        Protected m_Totals As Summary

        Protected m_Partner As EDIPartner
        Protected m_Transaction As EDITransaction

        Protected m_PartnerRow As tbEDIPartnerDataRow
        Protected m_PartnerTransactionRow As tbEDIPartnerTransactionDataRow

        Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
            m_User = EDIShared.User
            m_EDI = EDIShared
            m_Session = m_EDI.Session
        End Sub

        ''' <summary>
        ''' Shared by every instance and overwritten on each ProcessFile call, so it holds the
        ''' warehouses of whichever partner was processed last.
        ''' </summary>
        Protected Shared m_PartnerWarehouse As String = ""

        Public Delegate Sub FoundItemEventHandler(ByVal Totals As Summary)
        Public Event FoundItem As FoundItemEventHandler

        Public Delegate Sub LogInfoEventHandler(ByVal Message As String, ByVal EntryType As ACCTivate.DataExchange.Log.EntryType)
        Public Event LogInfo As LogInfoEventHandler

        ''' <summary>
        ''' Subclasses call this first because it is what sets m_Totals, which ProcessFile reads
        ''' when no Totals argument is given.
        ''' </summary>
        Public Overridable Function ProcessMailBox(ByVal Totals As Summary) As Boolean
            m_Totals = Totals


            '' The class instance resolution will first try to match the "pipeline.mailbox"/tbEDITransaction.mailbox 
            '' field against the value of the 'm_Totals.Box.FileFormat' value.  The value from the box also points
            '' to the 'FormatInfo.FileFormat' alias. There is also a second match tried just using the class context 
            '' of 'Base.TransactionID'.  In the current case, this supplier instance, if valid, can receive either 
            '' the enumerated EDI 945 from EDI, or the friendly IST format.  

            Return (m_Totals.Box.TransactionID = "945")
        End Function

        ''' <summary>
        ''' m_Totals must already be set, either here or by an earlier ProcessMailBox, since the
        ''' partner lookup reads its Box.
        ''' </summary>
        Public Overridable Function ProcessFile(ByVal FullName As String, Optional Totals As Summary = Nothing) As Boolean
            '' totals that are passed into the routine override
            '' instance expected to be present on instance
            If (Totals IsNot Nothing) Then m_Totals = Totals

            '' ensure that the partner is configured properly; look it up when
            '' either instance value is not set or when going to a different partner
            If (m_Partner Is Nothing) OrElse (m_Totals.Box.PartnerID <> m_Partner.PartnerID) Then _
                m_Partner = m_EDI.Partner(m_Totals.Box.PartnerID)

            '' Partner was not found
            If m_Partner Is Nothing Then Throw New ACCTivateException("Partner " + m_Totals.Box.PartnerID.QuotedText("""", False, False) + " not found.")

            m_Transaction = m_Partner.TransactionInfo("945")

            ' Refreshed on every file, even when the partner is unchanged.
            m_PartnerWarehouse = PartnerWarehouse(m_Session, m_Partner.GUIDPartnerAsString)

            Return True
        End Function

        Protected Function PartnerWarehouse(ByVal Session As Session, GUIDPartner As String) As String
            ' Builds one string of the partner's warehouse GUIDs in WarehouseID order, each in
            ' braces and comma-separated: warehouses A then B give "{A},{B}". With no warehouse
            ' @Result stays NULL, and appending the closing brace leaves it NULL.
            Dim SqlSelectPartnerWarehouse As String = _
                "DECLARE @Result VARCHAR(8000)" + _
                ";SELECT @Result=COALESCE(@Result+'},','')+'{'+CAST([GUIDWarehouse] AS VARCHAR(36)) FROM [dbo].[tbWarehouse] WHERE [GUIDPartner]=@GUIDPartner ORDER BY [WarehouseID]" + _
                ";SELECT [Result]=@Result+'}'"
            Try
                Dim Cmd As SqlClient.SqlCommand = SQLCommand_CreateWithParameters(SqlSelectPartnerWarehouse, {New SqlClient.SqlParameter("@GUIDPartner", GUIDPartner)}, False)
                Cmd.Connection = Session.Connections.ConnectionADODotNet
                Return CStr2(ReturnValue(Cmd, Nothing))
            Catch ex As Exception
                Throw
            End Try
        End Function

        Protected Sub RaiseFoundEvent()
            RaiseEvent FoundItem(m_Totals)
        End Sub


        Protected Sub RaiseLogEvent(Message As String, EntryType As ACCTivate.DataExchange.Log.EntryType)
            RaiseEvent LogInfo(Message, EntryType)
        End Sub

        ''' <summary>
        ''' One order line to be matched against a 945: ordered, shipped and invoiced quantities,
        ''' units, product identifiers and per-lot quantities.
        ''' </summary>
        Public Class Details945

            Public GUIDOrder As String = ""
            Public GUIDOrderDetail As String = ""
            Public LineNumber As Integer = 0
            Public QtyOutstanding As Decimal = 0
            Public PrevShipped As Decimal = 0
            Public PrevInvoiced As Decimal = 0
            Public Unit As String = ""
            Public DisplayUnit As String = ""
            Public DisplayUnitFactor As Decimal = 0
            ''' <summary>
            ''' Maps each lot or serial key to a quantity; ToString lists each entry as
            ''' LotSerial(key).
            ''' </summary>
            Public LotDictionary As New Dictionary(Of String, Decimal)

            Public GUIDWarehouse As String = ""
            Public GUIDProduct As String = ""
            Public ProductID As String = ""
            Public AlternateProductID As String = ""
            Public UPC As String = ""
            Public InnerPackQty As Decimal = 0
            Public OuterPackQty As Decimal = 0
            '' things outside the '945' definition group
            Public QtyShipped As Decimal = 0

            Public WasShipped As Boolean

            Public Sub New(ByVal DetailRow As DataRow)
                GUIDOrder = DetailRow("GUIDOrder").ToString()
                GUIDOrderDetail = DetailRow("GUIDOrderDetail").ToString()
                LineNumber = CInt2(DetailRow("LineNumber"))
                PrevShipped = CDec2(DetailRow("PrevShipped"))
                ' Holds what is left to ship, not the ordered quantity: 10 ordered with 4 already
                ' shipped gives 6.
                QtyOutstanding = CDec2(DetailRow("QtyOrdered")) - PrevShipped
                PrevInvoiced = CDec2(DetailRow("PrevInvoiced"))
                Unit = DetailRow("Unit").ToString()
                DisplayUnit = DetailRow("DisplayUnit").ToString()
                DisplayUnitFactor = CDec2(DetailRow("DisplayUnitFactor"))
                GUIDWarehouse = DetailRow("GUIDWarehouse").ToString()
                GUIDProduct = DetailRow("GUIDProduct").ToString()
                ProductID = DetailRow("ProductID").ToString()
                AlternateProductID = DetailRow("AlternateProductID").ToString()
                UPC = DetailRow("UPC").ToString()
                InnerPackQty = CDec2(DetailRow("InnerPackQty"))
                OuterPackQty = CDec2(DetailRow("OuterPackQty"))
                '' else calcluated in sum of tbJournal module

                WasShipped = False
            End Sub

            ''' <summary>
            ''' QtyShipped is not loaded from the row and starts at zero. With 6 outstanding and 6
            ''' shipped this gives False, and over-shipping also gives False.
            ''' </summary>
            Public Function HasScheduledQty() As Boolean
                Return ((QtyOutstanding - QtyShipped) > 0)
            End Function

            Public Overloads Function ToString(Optional MultiLine As Boolean = False) As String
                ' Produces "{0}:{1}, " for one line or "{0}<tab>{1}<newline>" for multi-line
                ' output, so every field ends with its separator.
                Dim Template As String = "{0}{1}{2}{3}".FormatWith("{0}", If(MultiLine, vbTab, ":"), "{1}", If(MultiLine, vbNewLine, ", "))
                Dim LotSerial As String = ""

                For Each KVP As KeyValuePair(Of String, Decimal) In LotDictionary
                    LotSerial &= Template.FormatWith("LotSerial(".ConcatThis(KVP.Key).ConcatThis(")"), KVP.Value)
                Next

                ' The trim applies only to the WasShipped piece, because the method call binds
                ' before the concatenation. That piece comes last, so it holds the only trailing
                ' separator to drop.
                Dim Result As String = _
                    Template.FormatWith("GUIDOrder", GUIDOrder) + _
                    Template.FormatWith("GUIDOrderDetail", GUIDOrderDetail) + _
                    Template.FormatWith("LineNumber", LineNumber) + _
                    Template.FormatWith("QtyOutstanding", QtyOutstanding) + _
                    Template.FormatWith("PrevShipped", PrevShipped) + _
                    Template.FormatWith("PrevInvoiced", PrevInvoiced) + _
                    Template.FormatWith("Unit", Unit) + _
                    Template.FormatWith("DisplayUnit", DisplayUnit) + _
                    Template.FormatWith("DisplayUnitFactor", DisplayUnitFactor) + _
                    Template.FormatWith("GUIDProduct", GUIDProduct) + _
                    Template.FormatWith("ProductID", ProductID) + _
                    Template.FormatWith("AlternateProductID", AlternateProductID) + _
                    Template.FormatWith("UPC", UPC) + _
                    Template.FormatWith("GUIDWarehouse", GUIDWarehouse) + _
                    LotSerial + _
                    Template.FormatWith("InnerPackQty", InnerPackQty) + _
                    Template.FormatWith("OuterPackQty", OuterPackQty) + _
                    Template.FormatWith("QtyShipped", QtyShipped) + _
                    Template.FormatWith("WasShipped", WasShipped).TrimCharacters(If(MultiLine, vbNewLine, ", "), False, True, True, True)

                Return Result
            End Function
        End Class
    End Class
End Namespace
