Imports ACCTivateApp.AdoDb
Namespace ACCTivateApp.ACCTivate.EDI

''' <summary>
''' Selects acknowledgement (855) rows for one partner and hands them to ExportSelectedOrders.
''' Format classes override ExportSelectedOrders and PODetailRS.
''' </summary>
Friend Class CustOrderAck
  Protected Const MESSAGE_BOX_TITLE As String = "Send Purchase Order Acknowledgements"

  Protected m_EDI As EDIShared
  Protected m_User As User
  Protected m_Session As Session
  Protected m_Totals As Summary
  Protected m_Partner As EDIPartner
  Protected m_Transaction As EDITransaction

  Protected m_SelectNewItems As Boolean
  Protected m_rsPOHeader As ADODB.Recordset
  Protected m_rsPODetail As ADODB.Recordset

#Region "Events"
#Region " Public Events "
  ''' <summary>
  ''' This event is raised to signal that processing will begin for a new item. This
  ''' event is raised AFTER the record has been read but BEFORE it is parsed.
  ''' </summary>
  Public Event FoundItem(ByVal Totals As Summary)
#End Region
#Region " Protected Events "
  Protected Sub RaiseFoundEvent()
    RaiseEvent FoundItem(m_Totals)
  End Sub
  Protected Sub RaiseLogEvent(ByVal Message As String, _
                     ByVal EntryType As DataExchange.Log.EntryType)
    RaiseEvent LogInfo(Message, EntryType)
  End Sub
#End Region
#Region " Public Events "
  ''' <summary>
  ''' This event is raised when the code needs to notify interested parties about
  ''' what is going on during processing.
  ''' </summary>
  Public Event LogInfo(ByVal Message As String, _
                      ByVal EntryType As DataExchange.Log.EntryType)
#End Region
#End Region

  Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
    '  Set members.
    m_User = EDIShared.User
    m_EDI = EDIShared
    m_Session = m_EDI.Session
  End Sub

  ''' <summary>
  ''' This method processes the passed mailbox information and does setup
  ''' for processing. The return value indicates if this is a type of mailbox
  ''' handled by this class.
  ''' </summary>
  Public Overridable Function ProcessMailBox(ByVal Totals As Summary) As Boolean
    '  First set the mailbox. If we only handle certain mail box messages
    '  then do all checks here and return false if nothing should be
    '  done here.
    m_Totals = Totals
    ' Only transaction ID 855 is handled. Any other ID returns False to tell the caller this class
    ' does not handle the mailbox.
    If m_Totals.Box.TransactionID <> "855" Then Return False
    Return True
  End Function
  ''' <summary>
  ''' This function processes the passed file name
  ''' </summary>
  ''' <remarks>Both signatures can not be used at the same time.</remarks>
  Public Overloads Overridable Function ProcessFile( _
                  ByVal FullName As String, _
                  Optional ByVal Totals As Summary = Nothing) As Boolean
    ' When Totals is omitted, the summary from an earlier call is reused, so m_Totals must already
    ' be set or the partner check below fails.
    If Totals IsNot Nothing Then m_Totals = Totals

    '  Set the partner object if not already set.
    If m_Partner Is Nothing OrElse _
       m_Totals.Box.PartnerID <> m_Partner.PartnerID Then
      m_Partner = m_EDI.Partner(m_Totals.Box.PartnerID)
    End If
    ' An unknown partner raises before the Try block, so it is not logged as a failure here.
    If m_Partner Is Nothing Then Throw New ACCTivateException("Partner " & _
                          m_Totals.Box.PartnerID.QuotedText("""", False, False) & " not found.")
    m_Transaction = m_Partner.TransactionInfo("855")

    ' Only the two selections that pick rows with Exported855=0 count as new items. Resubmissions
    ' pick rows already exported.
    m_SelectNewItems = m_Totals.Box.SelectionMethod.IsIn(SelectionType.NotSubmitted, _
                                                SelectionType.SubmitDate)

    RaiseFoundEvent()

    If FullName.IsEmpty Then
      '  Get the full file name.
      With m_Totals.Box
        ' A real export expands the outbound mailbox name from the path, mask, extension and
        ' transaction ID. A preview uses the box's own full path. A name passed in is used as
        ' given.
        If m_Totals.WriteToDatabase Then
          FullName = m_EDI.Mailbox_ExpandOut(.MailBoxPath, _
                                    .MailBoxFileMask, _
                                    .MailBoxFileExt, _
                                    .TransactionID, "000", "", Nothing)
        Else
          FullName = m_Totals.Box.FullPath(False)
        End If
      End With
    End If

    Try
      m_rsPOHeader = POHeaderRS(m_Totals.Box)

      ' ItemCount is the number of header rows, and it is zero when the query returns none.
      If m_rsPOHeader.HasRecords(False, False) Then
        m_Totals.ItemCount = m_rsPOHeader.RecordCount
      Else
        m_Totals.ItemCount = 0
      End If

      '  If not writing to the database just retrieve line count and leave.
      If m_Totals.WriteToDatabase.IsFalse Then
        m_Totals.ItemCount = m_rsPOHeader.RecordCount
        ' PodetailCount leaves m_rsPOHeader at its end.
        m_Totals.LineCount = PODetailCount()
        m_Totals.TotalLines = m_Totals.ItemCount + m_Totals.LineCount
        RaiseLogEvent("", DataExchange.Log.EntryType.InformationNote)
        Return True
      End If

      ' With nothing selected, this returns True without touching any existing file.
      If m_Totals.ItemCount = 0 Then
        '  Just log completion and leave
        Return True
      End If

      ' An existing file is replaced only after the user answers Yes. DefaultButton2 makes No the
      ' default, so pressing Enter keeps the file.
      If System.IO.File.Exists(FullName) Then
        Dim Response As MsgBoxResult
        Dim Message As String = FullName.QuotedText("""", False, False) & " will be overwritten." & _
                                vbLf & "Do you wish to continue?"


        Response = MsgBox(Message, _
                          MsgBoxStyle.YesNo Or _
                          MsgBoxStyle.Question Or _
                          MsgBoxStyle.DefaultButton2, _
                          MESSAGE_BOX_TITLE)
        If Response = MsgBoxResult.Yes Then
          Kill(FullName)
        Else
          ' Declining returns False without logging anything.
          Return False
        End If
      End If

      ' A failed export is logged, but True is still returned. Only an exception or a declined
      ' overwrite returns False.
      If ExportSelectedOrders(FullName) Then
        RaiseLogEvent("success", _
                      DataExchange.Log.EntryType.InformationNote)
      Else
        RaiseLogEvent("failure", _
                      DataExchange.Log.EntryType.InformationNote)
      End If
      Return True
    Catch ex As Exception
      ' Exceptions are logged with their stack and reported as failure rather than rethrown.
      RaiseLogEvent(ex.SimpleStack, _
                    DataExchange.Log.EntryType.ErrorNote)
      RaiseLogEvent("failure", _
                    DataExchange.Log.EntryType.InformationNote)
    End Try
    Return False
  End Function
  ''' <summary>
  ''' Format classes override this to write the file. This version writes nothing and returns False.
  ''' </summary>
  Protected Overridable Function ExportSelectedOrders(ByVal ExportPath As String) As Boolean
    Return False
  End Function

  ''' <summary>
  ''' This method returns the disctinct allowed dates that have PO numbers.
  ''' </summary>
  Public Shared Function AllowedDatesRS(ByVal Session As Session, _
                                        ByVal GUIDPartner As String) As ADODB.Recordset
    Dim rs As New ADODB.Recordset
    Dim cmd As New ADODB.Command
    With cmd
      ' These are the dates of orders still awaiting acknowledgement, using the same filter as the
      ' NotSubmitted selection. The test on t4.GUIDPartner drops rows that have no customer info,
      ' despite the outer joins.
      .CommandText = "SELECT DISTINCT t1.PODate " &
                     "FROM tbEDIOrdersEX t1 " &
                     "LEFT OUTER JOIN tbOrders t2 ON t2.GUIDOrder=t1.GUIDOrder " &
                     "LEFT OUTER JOIN tbCustomer t3 ON t3.GUIDCustomer=t2.GUIDCustomer " &
                     "LEFT OUTER JOIN tbCustomerInfo t4 ON t4.GUIDCustomer=t2.GUIDCustomer " &
                     "WHERE t4.GUIDPartner=? AND t1.Exported855=0 AND t2.OrderStatus IN('S','X') " &
                     "ORDER BY t1.PODate"
      .AppendParameter("GUIDPartner", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDPartner, Nothing, Nothing)
      .ActiveConnection = Session.Connections.ConnectionADODB
    End With

    With rs
      .CursorLocation = ADODB.CursorLocationEnum.adUseClient
      .Open(cmd,
            CursorType:=ADODB.CursorTypeEnum.adOpenStatic,
            LockType:=ADODB.LockTypeEnum.adLockReadOnly,
            Options:=ADODB.CommandTypeEnum.adCmdText)
      ' The client cursor already holds every row, so the recordset stays readable after the
      ' connection is detached.
      .ActiveConnection = Nothing
    End With
    Return rs
  End Function
  ''' <summary>
  ''' This method returns the distinct dates that have PO numbers for given 
  ''' partner GUID.
  ''' </summary>
  Public Shared Function SubmittedDatesRS(ByVal Session As Session, _
                                         ByVal GUIDPartner As String) As ADODB.Recordset
    Dim rs As New ADODB.Recordset
    Dim cmd As New ADODB.Command
    With cmd
      ' These values are compared by equality in the ReSubmitByDate selection.
      .CommandText = "SELECT DISTINCT t1.Exported855Date " &
                     "FROM tbEDIOrdersEX t1 " &
                     "LEFT OUTER JOIN tbOrders t2 ON t2.GUIDOrder=t1.GUIDOrder " &
                     "LEFT OUTER JOIN tbCustomer t3 ON t3.GUIDCustomer=t2.GUIDCustomer " &
                     "LEFT OUTER JOIN tbCustomerInfo t4 ON t4.GUIDCustomer=t2.GUIDCustomer " &
                     "WHERE t4.GUIDPartner=? AND t1.Exported855=1 " &
                     "ORDER BY t1.Exported855Date"
      .AppendParameter("GUIDPartner", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDPartner, Nothing, Nothing)
      .ActiveConnection = Session.Connections.ConnectionADODB
    End With

    With rs
      .CursorLocation = ADODB.CursorLocationEnum.adUseClient
      .Open(cmd,
            CursorType:=ADODB.CursorTypeEnum.adOpenStatic,
            LockType:=ADODB.LockTypeEnum.adLockReadOnly,
            Options:=ADODB.CommandTypeEnum.adCmdText)
      .ActiveConnection = Nothing
    End With
    Return rs
  End Function
  ''' <summary>
  ''' This method returns the distinct PO numbers for a given partner GUID.
  ''' </summary>
  Public Shared Function OrderNumbersRS(ByVal Session As Session,
                                       ByVal GUIDPartner As String) As ADODB.Recordset
    Dim rs As New ADODB.Recordset
    Dim cmd As New ADODB.Command
    With cmd
      ' These are PO numbers already exported, usable as bounds for ReSubmitByNumber.
      .CommandText = "SELECT DISTINCT t1.PONumber " &
                      "FROM tbEDIOrdersEX t1 " &
                      "LEFT OUTER JOIN tbOrders t2 ON t2.GUIDOrder=t1.GUIDOrder " &
                      "LEFT OUTER JOIN tbCustomer t3 ON t3.GUIDCustomer=t2.GUIDCustomer " &
                      "LEFT OUTER JOIN tbCustomerInfo t4 ON t4.GUIDCustomer=t2.GUIDCustomer " &
                      "WHERE t4.GUIDPartner=? AND t1.Exported855=1 " &
                      "ORDER BY t1.PONumber"
      .AppendParameter("GUIDPartner", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDPartner, Nothing, Nothing)
      .ActiveConnection = Session.Connections.ConnectionADODB
    End With

    With rs
      .CursorLocation = ADODB.CursorLocationEnum.adUseClient
      .Open(cmd,
            CursorType:=ADODB.CursorTypeEnum.adOpenStatic,
            LockType:=ADODB.LockTypeEnum.adLockReadOnly,
            Options:=ADODB.CommandTypeEnum.adCmdText)
      .ActiveConnection = Nothing
    End With
    Return rs
  End Function

  ''' <summary>
  ''' This method is used to "count" the number of detail lines to be exported.
  ''' Since we are more interested in properly exporting line items than counting 
  ''' headers the returned numbers reflect this.
  ''' </summary>
  Private Function PODetailCount() As Integer
    ' Sums the detail rows over every header. For example, headers with 2, 0 and 5 lines give 7.
    Dim Total As Integer = 0
    With m_rsPOHeader
      Try
        If m_rsPOHeader.HasRecords(True, False) Then
          Do While Not m_rsPOHeader.EOF
            With PODetailRS()
              If .HasRecords(False, False) Then
                Total += PODetailRS().RecordCount
              End If  '  If .HasRecords
            End With  '  With PODetailRS()
            .MoveNext()
          Loop  '  Do While Not m_rsPOHeaders.EOF
        End If  'If m_rsPOHeaders.HasRecords Then
      Catch ex As Exception
        ex.SimpleStack.DebugPrint()
        ' The exception is rethrown after printing so that ProcessFile's handler logs it.
        Throw
      End Try
    End With
    Return Total
  End Function
  ''' <summary>
  ''' This method setsup a recordset for processing detail lines.
  ''' </summary>
  Protected Overridable Function PODetailRS() As ADODB.Recordset
    ' Format classes override this. This version returns Nothing.
    Return Nothing
  End Function

  ''' <summary>
  ''' This method returns the open order header records to be exported.
  ''' </summary>
  Private Function POHeaderRS(ByVal Box As MailBox) As ADODB.Recordset
    Dim rs As New ADODB.Recordset
    Dim cmd As New ADODB.Command
    With cmd
      ' The parameters appended below must stay in step with the cases in POHeaderSQL.
      .CommandText = POHeaderSQL(Box.SelectionMethod)
      .AppendParameter("@GUIDPartner", _
                       ADODB.DataTypeEnum.adGUID, _
                       ADODB.ParameterDirectionEnum.adParamInput, 0, _
                       m_Partner.GUIDPartnerAsString, Nothing, Nothing)
      Select Case Box.SelectionMethod
        ' Only the partner parameter is needed.
        Case SelectionType.NotSubmitted : '  Do nothing to get open orders
        Case SelectionType.SubmitDate
          .AppendParameter("@OrderDate", _
                           ADODB.DataTypeEnum.adDBTimeStamp, _
                           ADODB.ParameterDirectionEnum.adParamInput, 0, _
                           m_Totals.Box.SelectionDate, Nothing, Nothing)
        Case SelectionType.ReSubmitByDate
          .AppendParameter("@SubmittedDate", _
                           ADODB.DataTypeEnum.adDBTimeStamp, _
                           ADODB.ParameterDirectionEnum.adParamInput, 0, _
                           m_Totals.Box.ResubmitDate, Nothing, Nothing)
        Case SelectionType.ReSubmitByNumber
          ' Both bounds are 40-character strings compared as text by BETWEEN, so '10' falls
          ' between '1' and '2'.
          .AppendParameter("@BeginNumber", _
                           ADODB.DataTypeEnum.adVarChar, _
                           ADODB.ParameterDirectionEnum.adParamInput, 40, _
                           m_Totals.Box.ResubmitFrom, Nothing, Nothing)
          .AppendParameter("@EndNumber", _
                           ADODB.DataTypeEnum.adVarChar, _
                           ADODB.ParameterDirectionEnum.adParamInput, 40, _
                           m_Totals.Box.ResubmitTo, Nothing, Nothing)
      End Select
      .ActiveConnection = m_Session.Connections.ConnectionADODB
      ' The text is rebuilt from the command only after every parameter has been appended.
      .CommandText = cmd.ToSQL
    End With
    With rs
      .CursorLocation = ADODB.CursorLocationEnum.adUseClient
      .Open(cmd, _
            CursorType:=ADODB.CursorTypeEnum.adOpenStatic, _
            LockType:=ADODB.LockTypeEnum.adLockReadOnly, _
            Options:=ADODB.CommandTypeEnum.adCmdText)
      .ActiveConnection = Nothing
    End With
    Return rs
  End Function
  ''' <summary>
  ''' This method returns the SQL statement used to get the PO header information.
  ''' </summary>
  Private Function POHeaderSQL(ByVal SelectType As SelectionType) As String
    ' The WHERE on t4 drops rows whose order, customer or customer info is missing, even though
    ' the joins are outer joins.
    Dim Value As String = "SELECT t1.* " & _
                          "FROM tbEDIOrdersEX t1 " & _
                          "LEFT OUTER JOIN tbOrders t2 " & _
                            "ON t2.GUIDOrder=t1.GUIDOrder " & _
                          "LEFT OUTER JOIN tbCustomer t3 " & _
                            "ON t3.GUIDCustomer=t2.GUIDCustomer " & _
                          "LEFT OUTER JOIN tbCustomerInfo t4 " & _
                            "ON t4.GUIDCustomer=t2.GUIDCustomer " & _
                          "WHERE t4.GUIDPartner=@GUIDPartner"
    ' A selection type not listed here leaves only the partner filter, which returns every row for
    ' the partner.
    Select Case SelectType
      Case SelectionType.NotSubmitted
        Value += " AND t1.Exported855=0 " &
                 "AND t2.OrderStatus IN('S','X') " &
                 "ORDER BY t1.PODate"
      Case SelectionType.SubmitDate
        '  The fields for submission were not added until version 7.0.x
        '  For ease of programming I can assume we will have at least 
        '  one export before the next migration. The "balance" exports
        '  will be able to catch the resubmission by SO # - or more
        '  appropriately PO # - in case of a problem.
        Value += " AND t1.PODate>=@OrderDate" &
                 " AND t1.Exported855=0" &
                 " AND t2.OrderStatus IN('S','X')" &
                 " ORDER BY t1.PODate"
      Case SelectionType.ReSubmitByDate
        ' This is an exact match, so the date passed must equal the stored Exported855Date,
        ' including any time part.
        Value += " AND t1.Exported855Date=@SubmittedDate " &
                 "AND t1.Exported855=1 " &
                 "ORDER BY t1.Exported855Date"
      Case SelectionType.ReSubmitByNumber
        ' The range is inclusive at both ends. A From value greater than To selects nothing.
        Value += " AND (t1.PONumber " &
                   "BETWEEN @BeginNumber AND @EndNumber" &
                 ")" &
                 " AND t1.Exported855=1" &
                 " ORDER BY t1.PONumber"
    End Select
    Return Value
  End Function
End Class
End Namespace
