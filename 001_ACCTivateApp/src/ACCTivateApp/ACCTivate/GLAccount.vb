' Looks up general-ledger data through ADODB recordsets returned by User.Application.ReturnRS on
' Connections.ConnectionCYMAGLADODB. Validate confirms that an account exists and hands back its
' description. GetAccountingPeriod maps a date to a fiscal year and period using the SMPeriod
' table. Both methods are shared, keep no state, and close their one recordset before every
' return.
Imports ADODB

Namespace ACCTivateApp.ACCTivate
Public Class GLAccount

    ''' <summary>
    ''' Returns True only when a row for the account exists. Description is written only in that
    ''' case, so on a miss the caller's value is left as it was.
    ''' </summary>
    Public Shared Function Validate(ByVal User As ACCTivate.User, ByVal Connections As ACCTivate.Connections, ByVal GLAccountID As Object, ByRef Description As String, Optional ByVal ByGUID As Boolean = False) As Boolean

        Dim rs As ADODB.Recordset
        Dim strSQL As String

        Validate = False

        ' Null or Nothing IDs return False without any query being run.
        If IsDBNull(GLAccountID) Or IsNothing(GLAccountID) Then Exit Function
        strSQL = "SELECT Account, Description FROM {{Gl_Acct}} WHERE Account = '" & PrepLIKEString(CStr(GLAccountID)) & "'"
        rs = User.Application.ReturnRS(Connections.ConnectionCYMAGLADODB, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, False)
        If Not rs.EOF Then
            Validate = True
            Description = rs.Fields("Description").Value
        End If
        rs.Close()

    End Function

    Public Shared Function GetAccountingPeriod(ByVal User As ACCTivate.User, ByVal Connections As ACCTivate.Connections, ByVal TransactionDate As Date, ByRef AccountingYear As Integer, ByRef AccountingPeriod As Integer, ByRef YearPeriodText As String) As Boolean

        Dim SMPeriodRS As ADODB.Recordset
        Dim strPeriodSMField As String
        Dim intSMPeriod As Integer
        Dim intMaxPeriods As Integer

        ' Reads the whole SMPeriod table through a client-side, static, read-only cursor. Each row
        ' describes one fiscal year, with StartDate, EndDate, Year, NumberOfPeriods and the
        ' columns Period1EndDate, Period2EndDate and so on.
        SMPeriodRS = User.Application.ReturnRS(Connections.ConnectionCYMAGLADODB, "SMPeriod", ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdTable, False)
        ' An empty table returns False and leaves all three ByRef outputs untouched, whereas the
        ' no-match path below sets YearPeriodText.
        If SMPeriodRS.EOF Then
            GetAccountingPeriod = False
            SMPeriodRS.Close()
            Exit Function
        End If
        SMPeriodRS.MoveFirst()

        Do While Not SMPeriodRS.EOF

            If TransactionDate >= SMPeriodRS("StartDate").Value And TransactionDate <= SMPeriodRS("EndDate").Value Then

                AccountingYear = SMPeriodRS("Year").Value
                intMaxPeriods = SMPeriodRS("NumberOfPeriods").Value

                ' Picks the first period whose end date is on or after the date. For example, a
                ' date after Period2EndDate but not after Period3EndDate gives AccountingPeriod 3
                ' and the text "Period 3, " followed by the year. If no period in a row qualifies,
                ' scanning moves on to later rows.
                For intSMPeriod = 1 To intMaxPeriods

                    strPeriodSMField = "Period" & CStr(intSMPeriod) & "EndDate"

                    If TransactionDate <= SMPeriodRS(strPeriodSMField).Value Then

                        AccountingPeriod = intSMPeriod
                        YearPeriodText = "Period " & CStr(AccountingPeriod) & ", " & CStr(AccountingYear)

                        GetAccountingPeriod = True
                        SMPeriodRS.Close()
                        Exit Function

                    End If

                Next

            End If

            SMPeriodRS.MoveNext()

        Loop

        SMPeriodRS.Close()

        ' Reached when no row covers the date. AccountingYear may already hold the year of a row
        ' that matched on its range.
        YearPeriodText = "Invalid Date"
        GetAccountingPeriod = False

    End Function

End Class
End Namespace
