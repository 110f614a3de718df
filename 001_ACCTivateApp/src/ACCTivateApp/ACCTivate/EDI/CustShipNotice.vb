' Base class for sending X12 856 ship notices. ProcessMailBox stores the run's Summary and accepts
' only 856 boxes. ProcessFile depends on that stored Summary when none is passed; it resolves the
' partner, picks an output name, loads matching shipments through ShipNoticeRS, and then either
' just counts them or writes the file. The writing belongs to ExportSelectedShipNotices, which
' subclasses override; the base version returns False. Results and finished files are reported
' through the FoundItem, LogInfo and FTPUpload events.
Option Explicit On

Imports System.IO
Imports ADODB


Imports ACCTivateApp.Extensions
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate.EDI
  Friend Class CustShipNotice

    Protected m_EDI As EDIShared
    Protected m_User As User
    Protected m_Session As Session

    Protected m_Totals As Summary
    Protected m_Partner As EDIPartner
    Protected m_Transaction As EDITransaction

    Protected Const MESSAGE_BOX_TITLE As String = "Send Shipment Notification"

    Protected m_rsShipmentHeader As Recordset
    Protected m_rsShipmentDetail As Recordset
    Protected m_IncludeSSCCAI As Boolean
    Protected m_ShipmentStructure As String

    ''' <summary>
    ''' m_User is taken from EDIShared.User; the User argument is not read.
    ''' </summary>
    Public Sub New(User As User, EDIShared As EDI.EDIShared)
      m_User = EDIShared.User
      m_EDI = EDIShared
      m_Session = m_EDI.Session
    End Sub

    Public Event FTPUpload(FullName As String)
    Public Event FoundItem(Totals As Summary)
    Public Event LogInfo(Message As String, EntryType As Log.EntryType)

    Public Overridable Function ProcessMailBox(Totals As Summary) As Boolean
      m_Totals = Totals
      Return m_Totals.Box.TransactionID = "856"
    End Function

    Public Overridable Function ProcessFile(FullName As String, Optional Totals As Summary = Nothing) As Boolean
      If Totals IsNot Nothing Then m_Totals = Totals
      ' The cached partner is reused across calls and reloaded only when the box names a different
      ' partner. The not-found exception is thrown before the Try, so it reaches the caller
      ' instead of being logged.
      If m_Partner Is Nothing OrElse m_Totals.Box.PartnerID <> m_Partner.PartnerID Then m_Partner = m_EDI.Partner(m_Totals.Box.PartnerID)
      If m_Partner Is Nothing Then Throw New ACCTivateException("Partner " & m_Totals.Box.PartnerID.QuotedText("""", False, False) & " not found.")
      m_Transaction = m_Partner.TransactionInfo("856")
      RaiseFoundEvent()
      ' With no name given, a real run expands the mailbox pattern, while a preview fills the
      ' %FILESTAMP% and %TIMESTAMP% tokens of the box path with fixed zero stamps.
      If FullName.IsEmpty Then
        If m_Totals.WriteToDatabase Then
          With m_Totals.Box
            FullName = m_EDI.Mailbox_ExpandOut(.MailBoxPath, .MailBoxFileMask, .MailBoxFileExt, .TransactionID, "000", "", Nothing)
          End With
        Else
          FullName = m_Totals.Box.FullPath(False).ReplaceThis("%FILESTAMP%", "00000000").ReplaceThis("%TIMESTAMP%", "00000000")
        End If

      End If


      m_IncludeSSCCAI = m_Transaction.Option_IsTrue("IncludeSSCCAI")

      m_ShipmentStructure = m_Transaction("ShipmentStructure")

      Try
        ResetRS(m_rsShipmentHeader)
        m_rsShipmentHeader = ShipNoticeRS(m_Totals.Box)
        If m_rsShipmentHeader.HasRecords(False, False) Then
          m_Totals.ItemCount = m_rsShipmentHeader.RecordCount
        Else
          m_Totals.ItemCount = 0
        End If

        ' A preview (WriteToDatabase false) only counts. TotalLines is the number of shipments
        ' plus their items, so 3 shipments holding 10, 4 and 6 items give 3 + 20 = 23.
        If m_Totals.WriteToDatabase.IsFalse Then
          m_Totals.LineCount = ShipmentItemTotalCount(m_rsShipmentHeader)
          m_Totals.TotalLines = m_Totals.ItemCount + m_Totals.LineCount
          RaiseLogEvent("", Log.EntryType.InformationNote)
          Return True
        End If


        ' With nothing selected, a real run succeeds without creating or touching any file.
        If m_Totals.ItemCount = 0 Then
          Return True
        End If
        If File.Exists(FullName) Then
          Dim Message As String = "{0} will be overwritten.{1}Do you wish to continue?".FormatWith(FullName.QuotedText("""", False, False), vbLf)
          ' No is the default button. Declining returns False with no export and no log entry;
          ' accepting deletes the old file first.
          If DialogResult.Yes = MessageBox.Show(Message, MESSAGE_BOX_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) Then
            Kill(FullName)
          Else
            Return False
          End If
        End If

        ' On success only the bare file name is stored in the Summary, while FTPUpload receives
        ' the full path.
        If ExportSelectedShipNotices(FullName) Then
          m_Totals.FileName = Path.GetFileName(FullName)
          RaiseFTPUploadEvent(FullName)
          RaiseLogEvent("success", Log.EntryType.InformationNote)
          Return True
        Else
          RaiseLogEvent("failure", Log.EntryType.InformationNote)
          Return False
        End If
      Catch ex As Exception
        RaiseLogEvent(ex.SimpleStack, Log.EntryType.ErrorNote)
        RaiseLogEvent("failure", Log.EntryType.InformationNote)
        Return False
      End Try
    End Function

    Protected Sub RaiseFTPUploadEvent(FullName As String)
      RaiseEvent FTPUpload(FullName)
    End Sub

    Protected Sub RaiseFoundEvent()
      RaiseEvent FoundItem(m_Totals)
    End Sub

    Protected Sub RaiseLogEvent(Message As String, EntryType As Log.EntryType)
      RaiseEvent LogInfo(Message, EntryType)
    End Sub

    Protected Overridable Function ExportSelectedShipNotices(ExportPath As String) As Boolean
      ' Export should be overridden by customer specific classes
      Return False
    End Function

    ''' <summary>
    ''' Lists the distinct calendar days, as short date strings, of the partner's shipments that are
    ''' unexported, have status 'S' and still have a non-voided pack. DATEADD over DATEDIFF from day
    ''' 0 drops the time, so two shipments on the same day give one entry.
    ''' </summary>
    Public Shared Function AllowedDates(Session As Session, GUIDPartner As String) As List(Of String)
      Try

        Dim rRet = New List(Of String)
        ' IsVELVATRA switches the customer join between CustomerID and GUIDCustomer.
        Dim sSQL = "SELECT DISTINCT [ShipmentDate]=DATEADD(dd, 0, DATEDIFF(dd, 0, s.ShipmentDate)) FROM tbShipment AS s INNER JOIN tbCustomerInfo AS ci ON " & If(IsVELVATRA(), "ci.CustomerID=s.CustomerID", "ci.GUIDCustomer=s.GUIDCustomer") + " WHERE ci.GUIDPartner=@GUIDPartner AND Exported856=0 AND s.ShipmentStatus='S' AND EXISTS(SELECT * FROM tbShipmentPack WHERE GUIDShipment=s.GUIDShipment AND Voided=0) ORDER BY 1"

        Using cmd = SQLCommand_CreateWithParameters(sSQL, {New SqlClient.SqlParameter("@GUIDPartner", GUIDPartner)}, False)
          cmd.Connection = Session.Connections.ConnectionADODotNet
          cmd.CommandTimeout = 180
          Using rs As SqlClient.SqlDataReader = cmd.ExecuteReader
            While rs.Read
              rRet.Add(rs.GetDateTime(0).ToShortDateString)
            End While
          End Using
        End Using
        Return rRet
      Catch ex As Exception
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Counts items across every pack of the shipment, with no Voided filter in the query, and
    ''' converts the ReturnValue result with CInt2.
    ''' </summary>
    Protected Function ShipmentItemCount(GUIDShipment As String) As Integer
      Try

        Dim cmd As SqlClient.SqlCommand

        cmd = SQLCommand_CreateWithParameters("SELECT COUNT(*) " +
  "FROM [tbShipment] AS s " +
  "INNER JOIN [tbShipmentPack] sp ON s.[GUIDShipment]=sp.[GUIDShipment] " +
  "INNER JOIN [tbShipmentItem] si ON sp.[GUIDShipmentPack]=si.[GUIDShipmentPack] " +
  "WHERE s.[GUIDShipment]=@GUIDShipment",
                                              {New SqlClient.SqlParameter("@GUIDShipment", GUIDShipment)},
                                              False)

        Return CInt2(m_Session.Connections.ReturnValue(cmd, Nothing))

      Catch ex As Exception
        Throw
      End Try

    End Function
    ''' <summary>
    ''' Runs one ShipmentItemCount query per shipment row and leaves the recordset at EOF. The
    ''' preview path returns right after, so that position is not read again.
    ''' </summary>
    Private Function ShipmentItemTotalCount(Data As Recordset) As Integer
      Dim i = 0
      If Data.HasRecords(True, False) Then
        While Not Data.EOF
          i += ShipmentItemCount(Data!GUIDShipment.AsGUIDString)
          Data.MoveNext()
        End While
      End If
      Return i
    End Function

    ''' <summary>
    ''' Only the pack with the lowest PackNumber is joined, to supply its CarrierPackageID. COALESCE
    ''' keeps shipments that have no pack and drops those whose lowest-numbered pack is voided.
    ''' </summary>
    Private Function ShipNoticeRS(Box As MailBox) As Recordset
      Try

        Dim sSQL As String

        sSQL = "SELECT s.*,sp.CarrierPackageID,ca.SCACCode FROM tbShipment s" +
               " LEFT OUTER JOIN tbShipmentPack AS sp ON sp.GUIDShipment=s.GUIDShipment AND sp.PackNumber=(SELECT MIN(PackNumber) FROM tbShipmentPack WHERE GUIDShipment=s.GUIDShipment)" +
               " LEFT OUTER JOIN tbCustomerInfo AS ci ON " & If(IsVELVATRA(), "ci.CustomerID=s.CustomerID", "ci.GUIDCustomer=s.GUIDCustomer") +
               " LEFT OUTER JOIN tbCarrier AS ca ON ca.Carrier=s.Carrier" +
               " WHERE ci.GUIDPartner=? AND COALESCE(sp.Voided,0)=0"

        ' Dates are matched as 10-character CONVERT style 120 text against varchar parameters.
        ' First-time selections need Exported856=0 and status 'S', while resubmissions need
        ' Exported856=1. Any other method adds no filter and no ORDER BY.
        Select Case Box.SelectionMethod
          Case SelectionType.NotSubmitted
            sSQL += " AND s.Exported856=0 AND s.ShipmentStatus='S' ORDER BY s.ShipmentDate"
          Case SelectionType.SubmitDate
            sSQL += " AND CONVERT(VARCHAR(10),s.ShipmentDate,120)=? AND s.Exported856=0 AND s.ShipmentStatus='S' ORDER BY s.ShipmentDate"
          Case SelectionType.ReSubmitByDate
            sSQL += " AND CONVERT(VARCHAR(10),s.Exported856Date,120)=? AND s.Exported856=1 ORDER BY s.Exported856Date"
          Case SelectionType.ReSubmitByNumber
            sSQL += " AND (s.ShipmentNumber BETWEEN ? AND ?) AND s.Exported856=1 ORDER BY s.ShipmentNumber"
        End Select
        Dim cmd As New Command
        With cmd
          .CommandText = sSQL
          ' Parameters are positional, so they must be appended in the order of the ? marks:
          ' GUIDPartner first, then the method's own values, such as ResubmitFrom and ResubmitTo
          ' for the BETWEEN range.
          .AppendParameter("GUIDPartner", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, m_Partner.GUIDPartnerAsString, Nothing, Nothing)
          Select Case Box.SelectionMethod
            Case SelectionType.NotSubmitted
            Case SelectionType.SubmitDate
              .AppendParameter("ShipmentDate", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 10, Box.SelectionDate.ToSQLDate, Nothing, Nothing)
            Case SelectionType.ReSubmitByDate
              .AppendParameter("SubmittedDate", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 10, Box.ResubmitDate.ToSQLDate, Nothing, Nothing)
            Case SelectionType.ReSubmitByNumber
              .AppendParameter("BeginNumber", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 40, Box.ResubmitFrom, Nothing, Nothing)
              .AppendParameter("EndNumber", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 40, Box.ResubmitTo, Nothing, Nothing)
          End Select
        End With
        Return m_Session.Connections.ReturnDisconnectedReadonlyRS(cmd)

      Catch ex As Exception
        Throw
      End Try
    End Function


  End Class

End Namespace
