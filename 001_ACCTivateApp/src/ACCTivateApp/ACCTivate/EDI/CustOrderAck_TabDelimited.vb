Option Compare Binary

Namespace ACCTivateApp.ACCTivate.EDI

''' <summary>
''' Claims tab-delimited 855 mailboxes only to report that the format is not supported.
''' </summary>
Class CustOrderAck_TabDelimited
  Inherits CustOrderAck

  Public Sub New(ByVal User As User, ByVal EDIShared As EDIShared)
    MyBase.New(User, EDIShared)
  End Sub
  Public Overrides Function ProcessMailBox(ByVal Totals As Summary) As Boolean
    ' Non-855 mailboxes are declined. Under Option Compare Binary the format test is
    ' case-sensitive, so "tab" is declined too.
    If Not MyBase.ProcessMailBox(Totals) Then
      Return False

    ElseIf Totals.Box.FileFormat <> "TAB" Then
      Return False

    Else
      '  Although this routine is called by the base class we can do additonal
      '  checks here or, if necessary, add more setup code and it will be done
      '  first or after this current code is executed depending on where
      '  the base routine is called.
      Dim Returned As Boolean = True

      '  Raise the found event letting the GUI display something...
      RaiseFoundEvent()
      ' With zero items the display shows nothing to process. This branch always logs an error and
      ' returns False.
      m_Totals.ItemCount = 0
      RaiseLogEvent("Processing of tab-delimited order acknowledments has not been implemented.", _
                    DataExchange.Log.EntryType.ErrorNote)
      RaiseLogEvent("failure", _
                    DataExchange.Log.EntryType.InformationNote)
      Return False
    End If
  End Function
  ''' <summary>
  ''' This routine ultimately generates the text file containing the order information
  ''' to be sent to the partner.
  ''' </summary>
  Public Overrides Function ProcessFile(ByVal FullName As String, _
                   Optional ByVal Totals As Summary = Nothing) As Boolean
    '  This routine gets all the information for the customer.
    If Not MyBase.ProcessFile(FullName, Totals) Then
      ' A False result from the base is logged as failure and returned as is.
      RaiseLogEvent("failure", _
                    DataExchange.Log.EntryType.InformationNote)
      Return False

    ElseIf Not m_Totals.WriteToDatabase Then
      '  Now just returns counts and estimations if no database writing.
      RaiseLogEvent("success", _
                    DataExchange.Log.EntryType.InformationNote)
      Return True

    Else
      ' Success is logged whenever the base returns True, and the base also returns True after its
      ' own export fails.
      RaiseLogEvent("success", _
                    DataExchange.Log.EntryType.InformationNote)
      Return True

    End If
  End Function

End Class
End Namespace
