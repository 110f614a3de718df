' Common is a shared helper class that COM clients reach through ICommon, and .NET code calls
' through its shared members. It holds application-wide constants: database column names, date and
' number formats, and tokenizer regexes. It also holds version data, which the shared constructor
' builds once from the assembly file and the registry. It hands out document numbers from
' tbNumbers, either through the GetNextNumber stored procedure or by reading the table directly,
' and it can retry until a caller-supplied existence check passes. The data-access overloads chain
' inward, from connection plus SQL to SqlCommand to ReturnDataSet to FillDataSet, and every path
' raises the command timeout to at least 180 seconds. Sessions supply the connection and
' transaction that those commands run on.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Threading
Imports ADODB
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Namespace ACCTivateApp.ACCTivate

<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<Guid("C71AE7FD-89AB-39AD-9CAE-AF2F00F98DE6"), ProgId("ACCTivateApp.ACCTivate.Common")> _
Partial Public Class Common
        Implements ACCTivateAppInterfaces.ICommon
#Region "Static Data"
    Private Shared Process As Process
    Public Const BETA As Boolean = False
    Public Const APPLICATION_EVENTSOURCE As String = "Acctivate"
    ''' <summary>
    ''' Read once, when the class is first used, from the assembly's product attribute through
    ''' My.Application.Info.
    ''' </summary>
    Public Shared ReadOnly Property ProductName As String = My.Application.Info.ProductName

    '********************************************************************
    'Basic Primary Keys And Null Values
    '********************************************************************
    Public Const NullGUID As String = "{00000000-0000-0000-0000-000000000000}"
    Public Const CustomerPK As String = "GUIDCustomer"
    Public Const VELVATRACustomerPK As String = "GUIDCustomer"

    Public Const CustomerTypePK As String = "GUIDCustomerType"

    Public Const ShipToPK As String = "GUIDLocation"
    Public Const SalespersonPK As String = "GUIDSalesperson"
    Public Const VendorPK As String = "GUIDVendor"
    Public Const TaxCategoryPK As String = "GUIDTaxCategory"

    '********************************************************************
    'Customer Credit Cards Table Name
    '********************************************************************
    Public Const CustomerCreditCardTable As String = "tbCustomer"
    Public Const NullValueString As String = "{00000000-0000-0000-0000-000000000000}"

    '********************************************************************
    'QB column names for the various link columns
    '********************************************************************
    Public Const ARAccountCol As String = "GUIDARAccount"
    Public Const CustomerARAccountCol As String = "GUIDARAccount"
    Public Const InvDiscAccountCol As String = "GUIDInvoiceDiscountAccount"
    Public Const BranchReturnsAccountCol As String = "GUIDReturnsAccount"
    Public Const BranchTradeDiscountCol As String = "GUIDTradeDiscount"
    Public Const BranchShippingChargeAccountCol As String = "GUIDShippingChargeAccount"
    Public Const APAccountCol As String = "GUIDAPAccount"
    Public Const TermsCodeCol As String = "GUIDTerms"

    Public Const SalesAccountSegCol As String = "GUIDSalesAccount"
    Public Const COGSAccountSegCol As String = "GUIDCOGSAccount"

    Public Const SalesAccountIDCol As String = "GUIDSalesAccount"
    Public Const CGSAccountIDCol As String = "GUIDCGSAccount"

    Public Const WarehouseInventoryAccountCol As String = "GUIDInventoryAccount"
    Public Const WarehousePurchaseAccountCol As String = "GUIDPurchaseAccount"
    Public Const WarehouseAdjustmentAccountCol As String = "GUIDAdjustmentAccount"
    Public Const WarehouseGainLossAccountCol As String = "GUIDGainLossAccount"

    '********************************************************************
    'VELVATRA column names for the various link columns
    '********************************************************************
    Public Const ProductClassCGSAdjAccountIDCol As String = "GUIDCGSAdjAccount"
    Public Const GLInventoryAccountCol As String = "GUIDGLInventoryAccount"
    Public Const GLOffsetAccountCol As String = "GUIDGLOffsetAccount"
    Public Const GLExpenseAccountCol As String = "GUIDGLExpenseAccount"

    '********************************************************************
    'Open Purchase Order Terms column name
    '********************************************************************
    Public Const POTermsCol As String = "GUIDTerms"

    Public Const COMPANYINISECTION As String = "QB Company"
    Public Const ACCOUNTINGINISECTION As String = "QB Path"

    Public Const ACCTIVATE_REGVALUE As String = "ACCTivatePath"
    Public Const ACCTIVATE_LOCAL_REGVALUE As String = "LocalACCTivatePath"

    Public Shared ReadOnly Property ACCTIVATE_REGPATH As String
        Get
            ' UIntPtr.Size is 4 only in a 32-bit process, where Windows already redirects SOFTWARE
            ' reads to the 32-bit view. A 64-bit process must name the Wow6432Node path explicitly
            ' to reach that same key, so both branches land on one set of values.
            If UIntPtr.Size = 4 Then
                Return "SOFTWARE\Evvobex\ACCTivate!\CurrentVersion"
            Else
                Return "SOFTWARE\Wow6432Node\Evvobex\ACCTivate!\CurrentVersion"
            End If
        End Get
    End Property

    ''' <summary>
    ''' The back end is fixed to Intacct. IsQB and IsVELVATRA always return False and IsIntacct always
    ''' returns True.
    ''' </summary>
    Public Shared Function IsQB() As Boolean
        Return False
    End Function

    Public Shared Function IsVELVATRA() As Boolean
        Return False
    End Function

    Public Shared Function IsIntacct() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' GetFinancialBackend only ever returns the last member, and Edition turns it into that
    ''' member's name as text.
    ''' </summary>
    Public Enum FinancialBackend
        Quickbooks
        VELVATRA
        Intacct
    End Enum

    ''' <summary>
    ''' A user's right to one permission, from the letter stored in tbAccessPermission.Option:
    ''' y allow, v read only, m modify, anything else none.
    ''' </summary>
    Public Enum AccessPermissionType
        NoPermission
        AllowPermission
        ReadOnlyPermission
        ModifyPermission
        ''' <summary>
        ''' The aliases below reuse the values of the first four members. So View =
        ''' ReadOnlyPermission compares True, and ToString on such a value may return any of the
        ''' names that share it.
        ''' </summary>
        NotAllowed = NoPermission
        FullControl = AllowPermission
        FullAccess = AllowPermission
        ReadWrite = AllowPermission
        ReadUpdateCreateDelete = AllowPermission
        Execute = AllowPermission
        All = AllowPermission
        None = NoPermission
        View = ReadOnlyPermission
        Edit = ModifyPermission
    End Enum

    ''' <summary>
    ''' How GetCodeList finds one item: by GUID, by QuickBooks list ID or by text.
    ''' </summary>
    Public Enum TypeID
        ''' <summary>
        ''' idNone is 0, the value a TypeID variable holds before it is assigned.
        ''' </summary>
        idNone
        idGUID
        idListID
        idText
    End Enum

    ''' <summary>
    ''' This fixed result agrees with the IsIntacct, IsQB and IsVELVATRA answers. Edition and the
    ''' COM Edition property both derive their text from it.
    ''' </summary>
    Public Shared Function GetFinancialBackend() As Common.FinancialBackend
        Return Common.FinancialBackend.Intacct
    End Function

    Public Shared ReadOnly Property Edition As String
        Get
            Return GetFinancialBackend().ToString()
        End Get
    End Property

    ''' <summary>
    ''' This explicit ICommon implementation lets COM callers, who work through an instance, reach
    ''' the shared Edition property.
    ''' </summary>
    Private ReadOnly Property ACCTivateApp_ACCTivateAppInterfaces_ICommon_Edition As String Implements ACCTivateAppInterfaces.ICommon.Edition
        Get
            Return Edition
        End Get
    End Property

    Public Const CUSTOMERIDLENGTH As Integer = 41
    Public Const GLACCOUNTLENGTH As Integer = 159
    Public Const PRODUCTIDLENGTH As Integer = 159

    Public Const ProductEdition As String = "Intacct"

    ''' <summary>
    ''' These converters are created once and shared by all callers. The first two differ only in
    ''' their final flag, and the third uses the current user's culture instead of the invariant
    ''' one. ISO8601_FORMAT can be used here even though it is declared further down, because
    ''' constants are fixed at compile time.
    ''' </summary>
    Public Shared DefaultConverter As ValueConverter = New ValueConverter(System.Globalization.CultureInfo.InvariantCulture, ISO8601_FORMAT, False)
    Public Shared DefaultMixedConverter As ValueConverter = New ValueConverter(System.Globalization.CultureInfo.InvariantCulture, ISO8601_FORMAT, True)
    Public Shared DefaultLocalConverter As ValueConverter = New ValueConverter(System.Globalization.CultureInfo.CurrentCulture, ISO8601_FORMAT, False)

    Friend Const COMRootNamespace As String = "ACCTivateApp.ACCTivate"
    Friend Const ApplicationClassGuid As String = "9932E2D7-2060-35DF-8B60-8CAA2E967BB1"
    Friend Const ApplicationConfigurationClassGuid As String = "3C82AA33-A72E-3FE0-8830-ADF3327645BA"
    ''' <summary>
    ''' CommonClassGuid repeats the Guid attribute on this class. If one changes without the other,
    ''' code that uses the constant refers to a different COM class than the one registered.
    ''' </summary>
    Friend Const CommonClassGuid As String = "C71AE7FD-89AB-39AD-9CAE-AF2F00F98DE6"
    Friend Const ComInteropClassGuid As String = "8137FAC8-768E-3E57-AABD-C4A245092720"
    Friend Const SessionClassGuid As String = "449C1699-E6EC-3919-9290-46A53847D886"
    Friend Const UserClassGuid As String = "48A3F067-9A6C-3593-AA24-380BCC3D37B5"
    Friend Const WebShoppingCartSyncClassGuid As String = "78A55D22-354D-3160-9724-82B92677E970"
    Friend Const IntuitProcessCreditCardClassGuid As String = "5512D0E3-B4DC-4ABB-97B3-CB4DA16B7FA2"
    Friend Const ANetProcessCreditCardClassGuid As String = "A26BC806-ABE5-44B7-A9E0-8944BC0112A0"

    Public Const URLRegExp As String = "(http[s]?[:][/][/])?[\w]+([.][\w]+)+([/](\w+[.]\w*|[.]\w+|\w+)?)*" 'Simplified regex, consult rfc3986 for full syntax

    ''' <summary>
    ''' In .NET regex alternation the first alternative that matches at a position wins, not the
    ''' longest one, so the order of alternatives decides the tokens. For example, "3.14" becomes
    ''' one decimal token before the URL branch can claim it. The final "." catches any single
    ''' leftover character, so every input character lands in some token.
    ''' </summary>
    Public Shared SentenceTokens As New Regex("\s+|[-]?\d+[.]\d+|(http[s]?[:][/][/])?[\w]+([.][\w]+)+([/](\w+[.]\w*|[.]\w+|\w+)?)*|[\w-]+|<=|>=|<>|\w+|.")
    ''' <summary>
    ''' "//" is listed before "/", and "&lt;=" before "&lt;", so two-character operators stay whole.
    ''' Quoted strings accept a doubled quote as an escape, so 'it''s' is one token.
    ''' </summary>
    Public Shared XPathTokens As New Regex("\s+|[/][/]|[/]|[|]|::|:|[(]|[)]|[[]|]|[$]|[*]|[+]|[-]|,|<=|>=|<|>|[@]|=|!=|'(''|[^'])*'|""(""""|[^""])*""|\d+[.]\d*|[.]\d+|\d+|[.]|\w+")
    ''' <summary>
    ''' A "--" comment token runs through its line-end characters. Bracketed identifiers, quoted
    ''' strings with doubled-quote escapes, numbers, and names with an optional leading @ each come
    ''' out as one token, while ? { } and % stand alone.
    ''' </summary>
    Public Shared SQLTokens As New Regex("\s+|[-][-].*([\r][\n]?|[\r]?[\n])|[+]|[-]|[*]|[/]|[?]|,|[%]|[(]|[)]|<=|>=|<>|<|>|=|[:]|[{]|[}]|[[][^[]*]|'(''|[^'])*'|""(""""|[^""])*""|\d+[.]\d*|[.]\d+|\d+|[.]|[@]?\w+")
    ''' <summary>
    ''' There is no catch-all branch, so characters outside JSON syntax match nothing and
    ''' Regex.Matches steps past them. Strings accept \" as an escape, and numbers may carry a
    ''' leading minus or start with a decimal point.
    ''' </summary>
    Public Shared JsonTokens As New Regex("\s+|[[]|]|[{]|[}]|[:]|[,]|""(\\""|[^""])*""|true|false|null|[-]?[0-9]+([.][0-9]*)?|[-]?[.][0-9]+")

    Public Const ACCTIVATE_KEY As String = "REPLACE_WITH_ACCTIVATE_KEY"
    Public Shared VersionInformation As Version

    ''' <summary>
    ''' Trailing zeros are dropped, and so is the decimal point when nothing follows it: 1.50D
    ''' formats as "1.5" and 2D as "2".
    ''' </summary>
    Public Const DecimalFormat As String = "0.#############################"
    ''' <summary>
    ''' The 'Z' is a quoted literal, so formatting does no time-zone conversion. Values must already
    ''' be in UTC for the text to be correct.
    ''' </summary>
    Public Const ISO8601_FORMAT As String = "yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'"
    Public Const ISO8601_DATE_FORMAT As String = "yyyy'-'MM'-'dd"

    ''' <summary>
    ''' "+0000" is literal text as well, so this format also expects UTC values and never writes a
    ''' real offset.
    ''' </summary>
    Public Const RFC2822_DATETIME_FORMAT As String = "ddd', 'dd' 'MMM' 'yyyy' 'HH':'mm':'ss' +0000'"

    ''' <summary>
    ''' These are Win32 imports for resolving mapped paths and network shares. NetApiBufferFree
    ''' releases the buffers that NetShareEnum and NetShareGetInfo allocate.
    ''' </summary>
    Private Declare Unicode Function WNetGetUniversalName Lib "mpr.dll" Alias "WNetGetUniversalNameW" (ByVal lpLocalPath As String, ByVal dwInfoLevel As Integer, ByVal lpBuffer As IntPtr, ByRef lpBufferSize As Integer) As Integer
    Private Declare Unicode Function NetShareEnumW Lib "netapi32.dll" Alias "NetShareEnum" (ByVal ServerName As String, ByVal Level As Integer, ByRef bufptr As IntPtr, ByVal prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByRef resumehandle As Integer) As Integer
    Private Declare Unicode Function NetShareGetInfoW Lib "netapi32.dll" Alias "NetShareGetInfo" (ByVal ServerName As String, ByVal NetName As String, ByVal Level As Integer, ByRef Buf As IntPtr) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32.dll" (ByVal lpbuf As IntPtr) As Integer

    ''' <summary>
    ''' Runs once, before the first use of any shared member, so VersionInformation is never Nothing
    ''' when GetACCTivateVersion or SetTestMode runs.
    ''' </summary>
    Shared Sub New()

        Dim ver As System.Version = Nothing
        VersionInformation = New Version
        ' The file version is copied only when GetVersionByPath returns 0. On any other result
        ' VersionInformation keeps the defaults of a new Version.
        If (VersionCheck.GetVersionByPath(Assembly.GetExecutingAssembly.Location, ver) = 0) Then
            VersionInformation.Major = ver.Major
            VersionInformation.Minor = ver.Minor
            VersionInformation.Build = ver.Build
            VersionInformation.Revision = ver.Revision
        End If

        ' The key is opened read-only. When it is missing, Test keeps its default; when it exists,
        ' any nonzero "Test" value turns test mode on.
        Using key As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Common.ACCTIVATE_REGPATH, False)
            If Not key Is Nothing Then VersionInformation.Test = CInt2(key.GetValue("Test", 0)) <> 0
        End Using

        ' Beta is forced off, in step with the BETA constant.
        VersionInformation.Beta = False
    End Sub

    Public Shared Function GetACCTivateVersion() As Version
        Return VersionInformation
    End Function

    ''' <summary>
    ''' This changes the shared VersionInformation, so the new flag applies to every caller in the
    ''' process until the next call.
    ''' </summary>
    Public Shared Sub SetTestMode(ByVal Value As Boolean)
        VersionInformation.Test = Value
    End Sub


#End Region

#Region "Data Access"

    ''' <summary>
    ''' The returned reader outlives the Using block, because disposing the command does not close
    ''' its reader. The caller must close it, and without MARS no other command can run on the
    ''' Session's connection until then.
    ''' </summary>
    Public Shared Function FindProductWarehouseByGUIDProductAndGUIDWarehouse(ByVal Session As Session, ByVal GUIDProduct As Guid, ByVal GUIDWarehouse As Guid) As SqlClient.SqlDataReader
        Using Cmd As SqlCommand = New SqlCommand("SELECT * FROM ProductWarehouseSummary WHERE GUIDProduct=@GUIDProduct And GUIDWarehouse=@GUIDWarehouse", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
            Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier)
            Cmd.Parameters("@GUIDProduct").Value = GUIDProduct
            Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier)
            Cmd.Parameters("@GUIDWarehouse").Value = GUIDWarehouse
            Return Cmd.ExecuteReader
        End Using
    End Function

    ''' <summary>
    ''' Finds the current maximum by sorting the column descending and reading only the first row.
    ''' If the highest value is 17 the result is 18, and an empty table gives 1.
    ''' </summary>
    Public Shared Function GetNextNumber(ByVal Cn As SqlClient.SqlConnection, ByVal Trans As SqlClient.SqlTransaction, ByVal TableName As String, ByVal ColumnName As String) As Integer
        ' Brackets with any "]" doubled keep each name a single delimited identifier, so a]b
        ' becomes [a]]b].
        Dim QuotedColumn As String = "[" & ColumnName.Replace("]", "]]") & "]"
        Dim QuotedTable As String = "[" & TableName.Replace("]", "]]") & "]"
        Using Cmd As New SqlCommand("SELECT " & QuotedColumn & " FROM " & QuotedTable & " ORDER BY " & QuotedColumn & " Desc", Cn, Trans)

            Using R As SqlDataReader = Cmd.ExecuteReader
                If R.Read Then
                    Return R.GetInt32(0) + 1
                Else
                    Return 1
                End If
            End Using

        End Using

    End Function


    ''' <summary>
    ''' ExistsCmd must already carry a "Number" parameter and an output parameter "rCount". The
    ''' document counts as existing when rCount comes back greater than 0.
    ''' </summary>
    Private Shared Function DocumentExists(ByVal Session As Session, ByVal Cmd As SqlCommand, ByVal Number As String) As Boolean
        Cmd.Parameters("Number").Value = CStr2(Number)
        Session.Connections.ExecuteADODotNetCommand(Cmd)
        Return (CInt(Cmd.Parameters("rCount").Value) > 0)
    End Function

    ''' <summary>
    ''' Returns the next number in the sequence sensitive to certain standard document tables/views.
    ''' </summary>
    ''' <param name="Session">The Session being used.</param>
    ''' <param name="NumberType">The Number Type. Currently supported: SalesOrder, APBill, ARInvoice, ArCredit, APCredit, Receipt</param>
    ''' <param name="Increment">Increment the number in the database.</param>
    ''' <returns>The next number</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNextNumber(ByVal Session As Session, ByVal NumberType As String, Optional ByVal Increment As Boolean = True, Optional ByVal ExistsCmd As SqlCommand = Nothing) As String
        ' Without an existence check, the number comes straight from tbNumbers on the Session's
        ' connection and transaction.
        If ExistsCmd Is Nothing Then
            Return GetNextNumber(Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet, NumberType, Increment)
        Else
            ' -999 marks that the range size has not been fetched yet, so GetNextNumberMaxCount is
            ' queried only after the first collision.
            Dim nextNumber As String, loopCount As Long = -999, count As Long = 0
            Do
                ' This recursive call passes no ExistsCmd, so it always takes the direct branch
                ' above.
                nextNumber = GetNextNumber(Session, NumberType, Increment)
                If Not DocumentExists(Session, ExistsCmd, nextNumber) Then
                    Return nextNumber
                ElseIf Not Increment Then
                    nextNumber = GetNextNumber(Session, NumberType)
                End If
                If loopCount < -1 Then
                    loopCount = GetNextNumberMaxCount(Session, NumberType)
                End If
                ' A loopCount of -1 (range unknown) never stops the loop. For a range of 100,
                ' count reaches 101 on the 102nd consecutive collision, and that collision throws.
                If loopCount >= 0 AndAlso count > loopCount Then Throw New ACCTivateException("No numbers left")
                count += 1
            Loop
        End If
    End Function


    ''' <summary>
    ''' Retrieves the next number for the given Number Type, optionally incrementing it in the database.
    ''' </summary>
    ''' <param name="Cn">A Connection.</param>
    ''' <param name="NumberType">The Number Type. Must be one of the types Listed in the tbNumbers Table</param>
    ''' <param name="Increment">Increment the number in the database</param>
    ''' <returns>The next Number for the given Number Type.</returns>
    Public Shared Function GetNextNumber(ByVal Cn As SqlConnection, ByVal Trans As SqlTransaction, ByVal NumberType As String, Optional ByVal Increment As Boolean = True) As String
        Dim Cmd As SqlCommand
        ' With Increment set, the stored procedure both returns and advances the number inside the
        ' caller's transaction.
        If Increment Then
            Cmd = New SqlCommand("EXEC GetNextNumber @NumberType, @NextNumber OUTPUT", Cn, Trans)
            Cmd.CommandType = CommandType.Text
            Cmd.Parameters.Add("@NumberType", SqlDbType.VarChar, 25)
            Cmd.Parameters("@NumberType").Value = NumberType
            Cmd.Parameters.Add("@NextNumber", SqlDbType.VarChar, 40)
            Cmd.Parameters("@NextNumber").Direction = ParameterDirection.Output
            Cmd.ExecuteNonQuery()

            Return CType(Cmd.Parameters("@NextNumber").Value, String)
        Else
            ' Without Increment, the next number is formatted from tbNumbers without changing the
            ' row. NextNumber is zero-padded to as many digits as HighNumber has, and a null
            ' prefix or suffix becomes empty. For HighNumber 99999, NextNumber 42 and prefix "SO",
            ' the result is "SO00042".
            Cmd = New SqlCommand("SELECT @NextNumber = COALESCE(Prefix, '') + right(replicate('0', FLOOR(LOG10(HighNumber) + 1)) + CAST(NextNumber AS VARCHAR(20)), FLOOR(LOG10(HighNumber) + 1)) + COALESCE(Suffix, '') FROM tbNumbers WHERE NumberType = @NumberType", Cn, Trans)
            Cmd.CommandType = CommandType.Text
            Cmd.Parameters.Add("@NumberType", SqlDbType.VarChar, 25)
            Cmd.Parameters("@NumberType").Value = NumberType
            Cmd.Parameters.Add("@NextNumber", SqlDbType.VarChar, 40)
            Cmd.Parameters("@NextNumber").Direction = ParameterDirection.Output
            Cmd.ExecuteNonQuery()

            Return CType(Cmd.Parameters("@NextNumber").Value, String)
        End If
    End Function

    ''' <summary>
    ''' Obtains the highest number for an entry in the tbNumbers table. Only checked valid for newer GetNextNumbers stored procedure
    ''' </summary>
    ''' <param name="Session">The Session object. If this is a SQL Session object, Session.Connections.ConnectionADODotNet must be valid</param>
    ''' <param name="NumberType">The NumberType for which the maximum number is desired.</param>
    ''' <returns>Returns 0 if no record exists for the type, -1 if the range could not be determined</returns>
    <CLSCompliant(False)>
    Public Shared Function GetNextNumberMaxCount(ByVal Session As Session, ByVal NumberType As String) As Integer
        ' When no row exists for the type, the result is 0.
        Dim NumberRow As DataRow = Session.Connections.ReturnDataRow("SELECT NextNumber, LowNumber, HighNumber, NoWrap FROM tbNumbers WHERE NumberType = '" & PrepLIKEString(NumberType) & "'", "tbNextNumber")
        If NumberRow Is Nothing Then Return 0


        Dim NoWrap As Boolean = FalseIfNull(NumberRow("NoWrap"))
        Dim Last As Object = NumberRow("NextNumber")

        Dim Start As Object = NumberRow("LowNumber")
        Dim Ending As Object = NumberRow("HighNumber")

        ' With NoWrap, only the numbers still left count. Without it, the whole range counts,
        ' because the sequence can wrap back to LowNumber.
        If (NoWrap) Then
            Start = Last
        End If

        If (IsDBNull(Start)) OrElse (IsDBNull(Ending)) Then
            Return -1
        Else
            ' For LowNumber 1, HighNumber 500 and NextNumber 480, this gives 500 when wrapping and
            ' 21 with NoWrap. A negative span is clamped to 0.
            Return Math.Max(CInt(Ending) - CInt(Start) + 1, 0)
        End If
    End Function

    <CLSCompliant(False)>
    Public Shared Function GetNextNumberADODB(ByVal Cn As ADODB.Connection, ByVal NumberType As String) As String
        Dim Cmd As New ADODB.Command
        ' ADODB binds "?" placeholders by position, so the order of the Append calls below must
        ' match them.
        Cmd.CommandText = "EXEC GetNextNumber ?, ? OUTPUT"
        Cmd.ActiveConnection = Cn
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText

        Cmd.Parameters.Append(Cmd.CreateParameter("@NumberType", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 25, NumberType))
        Cmd.Parameters.Append(Cmd.CreateParameter("@NextNumber", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 40))
        ' adExecuteNoRecords skips building a recordset, because only the output parameter is
        ' read.
        Cmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

        Return CStr(Cmd.Parameters("@NextNumber").Value)
    End Function

#End Region

#Region "Parameterized Query"

    ''' <summary>
    ''' The command is returned without a connection, so callers such as ReturnValue assign the
    ''' connection and transaction before executing it. A SqlParameter can belong to only one
    ''' command's collection, so the same Params array cannot be reused while another command still
    ''' holds it.
    ''' </summary>
    Public Shared Function SQLCommand_CreateWithParameters(ByVal SQL As String, ByVal Params() As SqlParameter, Optional ByVal Prepare As Boolean = False) As SqlCommand
        SQLCommand_CreateWithParameters = New SqlCommand(SQL)
        For Each p As System.Data.SqlClient.SqlParameter In Params
            SQLCommand_CreateWithParameters.Parameters.Add(p)
        Next
        If Prepare Then SQLCommand_CreateWithParameters.Prepare()
    End Function

    Public Shared Sub FillDataSet(ByVal DataSet As DataSet, ByVal Cmd As DbCommand, ByVal TableNames As String(), ByVal AllSchema As Boolean)

        ' Any shorter timeout, including the SqlClient default of 30 seconds, is raised to 180
        ' seconds. A longer one is left alone.
        If (Cmd.CommandTimeout < 180) Then Cmd.CommandTimeout = 180

        Dim Adpt As DbDataAdapter
        ' Only SqlCommand gets an adapter; any other DbCommand throws.
        If TypeOf (Cmd) Is SqlCommand Then
            Adpt = New SqlDataAdapter(CType(Cmd, SqlCommand))
        Else
            Throw New ArgumentException("Cmd must be a SqlCommand or PsqlCommand", "Cmd")
        End If

        ' AddWithKey also loads primary keys and column constraints, so later Find or Merge calls
        ' on the tables can use them.
        If AllSchema Then Adpt.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' Fill appends its tables after any that already exist, so the earlier count marks where
        ' the new tables start.
        Dim tableCount As Integer = DataSet.Tables.Count
        Dim sw As Stopwatch = System.Diagnostics.Stopwatch.StartNew()
        Adpt.Fill(DataSet)
        sw.Stop()

        ' Only the new tables are renamed, and only as many as there are names. With 1 existing
        ' table, 2 new ones and 3 names, tables 1 and 2 get names 0 and 1.
        For I As Integer = tableCount To Math.Min(tableCount + TableNames.Length, DataSet.Tables.Count) - 1
            DataSet.Tables(I).TableName = TableNames(I - tableCount)
        Next

        ' Queries that take longer than 10 seconds are logged with their SQL text.
        If sw.ElapsedMilliseconds > 10000 Then
            ErrorLog.MsgLog(String.Format("FillDataSet: {0} took {1} seconds", Cmd.CommandText, sw.ElapsedMilliseconds / 1000.0), Nothing, "")
        End If

    End Sub
    Public Shared Sub FillDataSet(ByVal DataSet As DataSet, ByVal Cmd As SqlCommand, ByVal TableName As String, ByVal AllSchema As Boolean)
        FillDataSet(DataSet, Cmd, New String() {TableName}, AllSchema)
    End Sub
    Public Shared Sub FillDataSet(ByVal DataSet As DataSet, ByVal Connection As SqlConnection, ByVal Trans As SqlTransaction, ByVal Sql As String, ByVal TableNames As String(), ByVal AllSchema As Boolean)
        FillDataSet(DataSet, New SqlCommand(Sql, Connection, Trans), TableNames, AllSchema)
    End Sub
    Public Shared Sub FillDataSet(ByVal DataSet As DataSet, ByVal Connection As SqlConnection, ByVal Trans As SqlTransaction, ByVal Sql As String, ByVal TableName As String, ByVal AllSchema As Boolean)
        FillDataSet(DataSet, New SqlCommand(Sql, Connection, Trans), TableName, AllSchema)
    End Sub


    Public Shared Function ReturnDataTable(ByVal Connection As SqlConnection, ByVal Trans As SqlTransaction, ByVal Sql As String, ByVal TableName As String, ByVal AllSchema As Boolean) As DataTable
        Return ReturnDataTable(New SqlCommand(Sql, Connection, Trans), TableName, AllSchema)
    End Function

    ''' <summary>
    ''' The table is removed from its DataSet because a DataTable can belong to only one DataSet at
    ''' a time. Detached, the caller can add it to another one.
    ''' </summary>
    Public Shared Function ReturnDataTable(ByVal Cmd As DbCommand, ByVal TableName As String, ByVal AllSchema As Boolean) As DataTable
        Dim Data As DataSet = ReturnDataSet(Cmd, TableName, AllSchema)
        Dim DT As DataTable = Data.Tables(TableName)
        Data.Tables.Remove(DT)
        Return DT
    End Function

    ''' <summary>
    ''' Columns come from the reader's schema, and rows are copied one value at a time so that a
    ''' window of the results can be taken. With Skip 10 and Count 5, rows 0 to 9 are read and
    ''' discarded, and rows 10 to 14 are kept.
    ''' </summary>
    Public Shared Function ReturnDataTable(ByVal Reader As SqlDataReader, ByVal TableName As String, ByVal Skip As Integer, ByVal Count As Integer, ByVal AllSchema As Boolean) As DataTable
        Dim DT As New DataTable
        Dim R As DataRow
        Dim I, J As Integer

        For J = 0 To Reader.FieldCount - 1
            DT.Columns.Add(Reader.GetName(J), Reader.GetFieldType(J))
        Next

        I = 0
        ' If the reader runs out while skipping, the next loop ends at once and the table comes
        ' back empty.
        While I < Skip
            If Not Reader.Read Then Exit While
            I += 1
        End While

        ' A negative Count keeps every remaining row.
        While (I < Skip + Count) Or Count < 0
            If Not Reader.Read Then Exit While
            R = DT.NewRow
            For J = 0 To Reader.FieldCount - 1
                R(J) = Reader(J)
            Next
            DT.Rows.Add(R)
            I += 1
        End While
        ' AcceptChanges marks the copied rows Unchanged, so they are not treated as new inserts
        ' later.
        DT.AcceptChanges()
        DT.TableName = TableName

        Return DT
    End Function

    Public Shared Function ReturnDataSet(ByVal Connection As SqlConnection, ByVal Trans As SqlTransaction, ByVal Sql As String, ByVal TableNames As String(), ByVal AllSchema As Boolean) As DataSet
        Return ReturnDataSet(New SqlCommand(Sql, Connection, Trans), TableNames, AllSchema)
    End Function

    Public Shared Function ReturnDataSet(ByVal Connection As SqlConnection, ByVal Trans As SqlTransaction, ByVal Sql As String, ByVal TableName As String, ByVal AllSchema As Boolean) As DataSet
        Return ReturnDataSet(New SqlCommand(Sql, Connection, Trans), TableName, AllSchema)
    End Function

    Public Shared Function ReturnDataSet(ByVal Cmd As DbCommand, ByVal TableName As String, ByVal AllSchema As Boolean) As DataSet
        Return ReturnDataSet(Cmd, New String() {TableName}, AllSchema)
    End Function

    Public Shared Function ReturnDataSet(ByVal Cmd As DbCommand, ByVal TableNames As String(), ByVal AllSchema As Boolean) As DataSet
        Dim DataSet As New DataSet
        FillDataSet(DataSet, Cmd, TableNames, AllSchema)
        Return DataSet
    End Function

    Public Shared Function ReturnDataSet(ByVal Cmd As SqlCommand, ByVal TableName As String, ByVal Skip As Integer, ByVal Count As Integer, ByVal AllSchema As Boolean) As DataSet
        If (Cmd.CommandTimeout < 180) Then
            Cmd.CommandTimeout = 180
        End If

        ' Without paging, the adapter path fills the DataSet, with its schema options and table
        ' naming.
        If Skip = 0 And Count < 0 Then
            Return ReturnDataSet(Cmd, TableName, AllSchema)
        End If

        Dim DT As DataTable
        ' When paging, the reader is closed once the window is copied, before the table is wrapped
        ' in a new DataSet.
        Using R As SqlDataReader = Cmd.ExecuteReader
            DT = ReturnDataTable(R, TableName, Skip, Count, AllSchema)
        End Using

        Dim DS As New DataSet
        DS.Tables.Add(DT)
        ReturnDataSet = DS

    End Function

    Public Shared Function ReturnDataSet(ByVal Cn As SqlConnection, ByVal Trans As SqlTransaction, ByVal Sql As String, ByVal TableName As String, ByVal Skip As Integer, ByVal Count As Integer, ByVal AllSchema As Boolean) As DataSet
        Dim Cmd As New SqlCommand(Sql, Cn, Trans)
        Return ReturnDataSet(Cmd, TableName, Skip, Count, AllSchema)
    End Function

    ''' <summary>
    ''' Only the first row is read. The value comes from the first column, or from FieldName when
    ''' one is given.
    ''' </summary>
    Public Shared Function ReturnValue(ByVal Cmd As SqlCommand, Optional ByVal FieldName As String = Nothing) As Object
        If (Cmd.CommandTimeout < 180) Then Cmd.CommandTimeout = 180

        Using R As SqlDataReader = Cmd.ExecuteReader
            If R.Read Then
                If FieldName Is Nothing Then Return R(0)
                Return R(FieldName)
            End If
        End Using

        ' DBNull.Value, not Nothing, signals that the query returned no row, so callers can test
        ' for it just as they do for a database null.
        Return DBNull.Value
    End Function

    Public Shared Function ReturnValue(ByVal User As ACCTivate.User, ByVal SQL As String, ByVal Params() As SqlParameter) As Object
        ' The session is opened just for this query and disposed afterward, so the query runs
        ' outside any transaction the caller holds elsewhere.
        Using Session As Session = User.OpenSession(15)
            Return ReturnValue(Session, SQL, Params)
        End Using
    End Function

    ''' <summary>
    ''' ParamArray lets callers list parameters inline. The command takes the Session's connection
    ''' and transaction, so it joins any open transaction.
    ''' </summary>
    Public Shared Function ReturnValue(ByVal Session As Session, ByVal SQL As String, ByVal ParamArray Params() As SqlParameter) As Object
        Using Cmd As SqlCommand = SQLCommand_CreateWithParameters(SQL, Params)
            Cmd.Connection = Session.Connections.ConnectionADODotNet
            Cmd.Transaction = Session.Connections.TransactionADODotNet
            ReturnValue = ReturnValue(Cmd, Nothing)
        End Using
    End Function


    Public Shared Function ReturnValue(ByVal Cn As SqlClient.SqlConnection, ByVal Trans As SqlClient.SqlTransaction, ByVal Sql As String, Optional ByVal FieldName As String = Nothing) As Object

        Using Cmd As New SqlCommand(Sql, Cn, Trans)
            Return ReturnValue(Cmd, FieldName)
        End Using

    End Function

    ''' <summary>
    ''' Returns the first row that Select finds. row is left unchanged when nothing matches.
    ''' </summary>
    Public Shared Function FindRow(ByVal tbl As DataTable, ByVal Filter As String, Optional ByRef row As System.Data.DataRow = Nothing) As Boolean
        Dim rows() As System.Data.DataRow = Nothing
        If Common.FindRows(tbl, Filter, rows) Then
            row = rows(0)
            Return True
        End If
        Return False
    End Function
    Public Shared Function FindRows(ByVal tbl As DataTable, ByVal Filter As String, Optional ByRef rows() As System.Data.DataRow = Nothing) As Boolean
        rows = tbl.Select(Filter)
        ' An empty result array has an upper bound of -1, so this is True whenever at least one
        ' row matched.
        Return rows.GetUpperBound(0) > -1
    End Function

    ''' <summary>
    ''' Each row is keyed by its KeyColumn value. Hashtable.Add throws on a duplicate key, so the
    ''' column must hold unique values.
    ''' </summary>
    Public Shared Function GetHashtableIndexFromDataTable(ByVal Table As DataTable, ByVal KeyColumn As String) As Hashtable
        Dim Index As Hashtable = New Hashtable
        For I As Integer = 0 To Table.Rows.Count - 1
            Index.Add(Table.Rows(I)(KeyColumn), Table.Rows(I))
        Next
        Return Index
    End Function

    ''' <summary>
    ''' The connection is returned open, and the caller owns it and must dispose it.
    ''' </summary>
    Public Shared Function OpenConnectionADODotNet(ByVal ConnectionString As String, Optional ConnectionTimeout As Integer = 15) As SqlConnection
        ConnectionString = ConnectionString + String.Format(";Connection Timeout={0}", ConnectionTimeout)
        OpenConnectionADODotNet = New SqlConnection(ConnectionString)
        OpenConnectionADODotNet.Open()
    End Function

#End Region

    ''' <summary>
    ''' Accepts either a DataTable or a DataRow, using the row's table in the second case. Any other
    ''' object gives 0.
    ''' </summary>
    Private Function ACCTivateApp_ACCTivateAppInterfaces_ICommon_GetColumnCount(ByVal DataTable As Object) As Integer Implements ACCTivateAppInterfaces.ICommon.GetColumnCount
        If TypeOf DataTable Is DataTable Then
            Return DirectCast(DataTable, DataTable).Columns.Count
        ElseIf TypeOf DataTable Is DataRow Then
            Return DirectCast(DataTable, DataRow).Table.Columns.Count
        End If
        Return 0
    End Function

    ''' <summary>
    ''' COM callers may pass a column name or a position. A String Index is looked up by name, and
    ''' anything else is converted to an integer position.
    ''' </summary>
    Private Function ACCTivateApp_ACCTivateAppInterfaces_ICommon_GetColumnName(ByVal DataTable As Object, ByVal Index As Object) As String Implements ACCTivateAppInterfaces.ICommon.GetColumnName
        If TypeOf Index Is String Then
            Return DirectCast(DataTable, DataTable).Columns(CStr(Index)).ColumnName
        Else
            Return DirectCast(DataTable, DataTable).Columns(CInt(Index)).ColumnName
        End If
    End Function

    ''' <summary>
    ''' The column's .NET DataType is mapped to the matching ADODB type, so COM clients can treat
    ''' the column like a recordset field.
    ''' </summary>
    <CLSCompliant(False)>
    Private Function ACCTivateApp_ACCTivateAppInterfaces_ICommon_GetColumnType(ByVal DataTable As Object, ByVal Index As Object) As ADODB.DataTypeEnum Implements ACCTivateAppInterfaces.ICommon.GetColumnType
        If TypeOf Index Is String Then
            Return DataTypeToAdodbDataTypeEnum(DirectCast(DataTable, DataTable).Columns(CStr(Index)).DataType)
        Else
            Return DataTypeToAdodbDataTypeEnum(DirectCast(DataTable, DataTable).Columns(CInt(Index)).DataType)
        End If
    End Function

    ''' <summary>
    ''' The DataTableCollection indexer returns Nothing when no table has that name.
    ''' </summary>
    Private Function ACCTivateApp_ACCTivateAppInterfaces_ICommon_GetDataTable(ByVal DataSet As Object, ByVal TableName As String) As Object Implements ACCTivateAppInterfaces.ICommon.GetDataTable
        Return DirectCast(DataSet, DataSet).Tables(TableName)
    End Function

    ''' <summary>
    ''' This counts the DefaultView, so a RowFilter set on the view reduces the result. It stays
    ''' consistent with GetDataRow, which indexes the same view.
    ''' </summary>
    Private Function ACCTivateApp_ACCTivateAppInterfaces_ICommon_GetRowCount(ByVal DataTable As Object) As Integer Implements ACCTivateAppInterfaces.ICommon.GetRowCount
        Return DirectCast(DataTable, DataTable).DefaultView.Count
    End Function

    Private Function ACCTivateApp_ACCTivateAppInterfaces_ICommon_GetDataRow(ByVal DataTable As Object, ByVal I As Integer) As Object Implements ACCTivateAppInterfaces.ICommon.GetDataRow
        Return DirectCast(DataTable, DataTable).DefaultView.Item(I).Row
    End Function

End Class
End Namespace
