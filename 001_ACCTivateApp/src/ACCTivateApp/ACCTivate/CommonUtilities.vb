Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' The shared helpers of Common that the other files call: null handling for database values,
    ''' GUID text, quoting, dates, INI and XPath look-ups, and password encryption.
    ''' </summary>
    Partial Public Class Common

        ''' <summary>
        ''' An action on one value, for a lambda that a method keeps in a local.
        ''' </summary>
        Public Delegate Sub [Call](Of T)(ByVal Value As T)

#Region "Null handling"

        Private Shared Function IsNullValue(ByVal Value As Object) As Boolean
            Return Value Is Nothing OrElse IsDBNull(Value)
        End Function

        ''' <summary>
        ''' NotNullValue replaces a value that is not null; when it is Nothing the value itself is
        ''' returned, so IfNull(X, DBNull.Value) is SQL's ISNULL.
        ''' </summary>
        Public Shared Function IfNull(ByVal Value As Object, Optional ByVal NullValue As Object = Nothing, Optional ByVal NotNullValue As Object = Nothing) As Object
            If IsNullValue(Value) Then Return NullValue
            Return If(NotNullValue, Value)
        End Function

        Public Shared Function DefaultIfNull(ByVal Value As Object, ByVal DefaultValue As Object) As Object
            Return If(IsNullValue(Value), DefaultValue, Value)
        End Function

        Public Shared Function NothingIfNull(ByVal Value As Object) As Object
            Return If(IsNullValue(Value), Nothing, Value)
        End Function

        Public Shared Function NothingIfNull(Of T)(ByVal Value As Object) As T
            If IsNullValue(Value) Then Return Nothing
            Return CType(Value, T)
        End Function

        Public Shared Function ZeroIfNull(ByVal Value As Object) As Object
            Return If(IsNullValue(Value), 0D, Value)
        End Function

        Public Shared Function FalseIfNull(ByVal Value As Object) As Boolean
            Return Not IsNullValue(Value) AndAlso CBool(Value)
        End Function

        Public Shared Function NullIfNothing(ByVal Value As Object) As Object
            Return If(Value Is Nothing, DBNull.Value, Value)
        End Function

        ''' <summary>
        ''' SQL's NULLIF: DBNull when the value equals NullValue, else the value.
        ''' </summary>
        Public Shared Function NullIf(ByVal Value As Object, ByVal NullValue As Object) As Object
            If IsNullValue(Value) OrElse Object.Equals(Value, NullValue) OrElse (TypeOf Value Is String AndAlso TypeOf NullValue Is String AndAlso CStr(Value) = CStr(NullValue)) Then Return DBNull.Value
            Return Value
        End Function

        ''' <summary>
        ''' ThenValue when the value is null or equals OrValue, else the value.
        ''' </summary>
        Public Shared Function IfNullOr(Of T)(ByVal Value As Object, ByVal OrValue As T, ByVal ThenValue As T) As T
            If IsNullValue(Value) Then Return ThenValue
            Dim Typed As T = CType(Value, T)
            Return If(EqualityComparer(Of T).Default.Equals(Typed, OrValue), ThenValue, Typed)
        End Function

        Public Shared Function ValueOrDefault(ByVal Data As ADODB.Recordset, ByVal FieldName As String, ByVal DefaultValue As Object) As Object
            If Data Is Nothing OrElse Data.EOF OrElse Data.BOF Then Return DefaultValue
            Return DefaultIfNull(Data.Fields(FieldName).Value, DefaultValue)
        End Function

#End Region

#Region "GUIDs"

        ''' <summary>
        ''' A new GUID in the database's text form, braced and upper case.
        ''' </summary>
        Public Shared Function GetGUID() As String
            Return UCase(Guid.NewGuid().ToString("B"))
        End Function

        Public Shared Function IsGUID(ByVal Value As String) As Boolean
            Dim G As Guid
            Return Value IsNot Nothing AndAlso Guid.TryParse(Value, G)
        End Function

        ''' <summary>
        ''' A GUID value (Guid or text) in the database's text form; DBNull for a null or empty value.
        ''' </summary>
        Public Shared Function DBGUIDToString(ByVal Value As Object) As Object
            Dim G As Guid
            If TypeOf Value Is String AndAlso Guid.TryParse(CStr(Value), G) Then Return ToAdodbGuid(G)
            Return ToAdodbGuid(Value)
        End Function

        ''' <summary>
        ''' GUID text as the Guid a parameter takes; DBNull for a null or empty value.
        ''' </summary>
        Public Shared Function StringToDBGUID(ByVal Value As Object) As Object
            Return ToAdoDotNetGuid(Value)
        End Function

        ''' <summary>
        ''' A GUID as short text (base 64 of its bytes), for a key that must stand in for the GUID.
        ''' </summary>
        Public Shared Function EncodeGUID(ByVal Value As String) As String
            Return Convert.ToBase64String(New Guid(Value).ToByteArray())
        End Function

#End Region

#Region "Text"

        Public Shared Function QuotedText(ByVal Value As String, Optional ByVal QuoteCharacter As String = """", Optional ByVal DoubleApostrophes As Boolean = False, Optional ByVal TrailingComma As Boolean = False) As String
            Return ObjectExtensions.QuotedText(Value, QuoteCharacter, DoubleApostrophes, TrailingComma)
        End Function

        Public Shared Function DBQuote(ByVal Value As String, Optional ByVal DoubleApostrophes As Boolean = False) As String
            Return ObjectExtensions.DBQuote(Value, DoubleApostrophes)
        End Function

        ''' <summary>
        ''' A positive number in letters: 1 is A, 26 is Z, 27 is AA.
        ''' </summary>
        Public Shared Function ToBase26(ByVal Value As Integer) As String
            Dim Result As String = ""
            While Value > 0
                Value -= 1
                Result = ChrW(AscW("A"c) + Value Mod 26) & Result
                Value \= 26
            End While
            Return Result
        End Function

        Public Shared Function IsIn(Of T)(ByVal Value As T, ByVal ParamArray CheckList As T()) As Boolean
            Return ObjectExtensions.IsIn(Value, CheckList)
        End Function

        ''' <summary>
        ''' Text for a quoted SQL literal: apostrophes doubled.
        ''' </summary>
        Public Shared Function PrepLIKEString(ByVal Value As Object) As String
            Return CStr2(Value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Text for a LIKE pattern with ESCAPE '^': the wildcards and the escape character are
        ''' escaped, apostrophes doubled.
        ''' </summary>
        Public Shared Function PrepLIKEStringEscape(ByVal Value As Object) As String
            Dim Text As String = CStr2(Value).Replace("^", "^^")
            For Each Wildcard As String In {"%", "_", "["}
                Text = Text.Replace(Wildcard, "^" & Wildcard)
            Next
            Return Text.Replace("'", "''")
        End Function

        Public Shared Function String_IsEqual(ByVal Value1 As String, ByVal Value2 As String, ByVal Compare As CompareMethod) As Boolean
            Return StrComp(If(Value1, ""), If(Value2, ""), Compare) = 0
        End Function

        ''' <summary>
        ''' Compares text with its runs of digits taken as numbers, so "A2" sorts before "A10".
        ''' </summary>
        Public Shared Function NaturalStringComparison(ByVal X As String, ByVal Y As String) As Integer
            Dim PartsX As String() = System.Text.RegularExpressions.Regex.Split(If(X, ""), "(\d+)")
            Dim PartsY As String() = System.Text.RegularExpressions.Regex.Split(If(Y, ""), "(\d+)")
            For I As Integer = 0 To Math.Min(PartsX.Length, PartsY.Length) - 1
                Dim Result As Integer
                Dim NX, NY As Decimal
                If I Mod 2 = 1 AndAlso Decimal.TryParse(PartsX(I), NX) AndAlso Decimal.TryParse(PartsY(I), NY) Then
                    Result = NX.CompareTo(NY)
                Else
                    Result = String.Compare(PartsX(I), PartsY(I), StringComparison.CurrentCultureIgnoreCase)
                End If
                If Result <> 0 Then Return Result
            Next
            Return PartsX.Length.CompareTo(PartsY.Length)
        End Function

        Public Shared Function EscapeURL(ByVal Value As Object) As String
            Return Uri.EscapeDataString(CStr2(Value))
        End Function

        ''' <summary>
        ''' The messages of the exception and of each inner exception, joined by Separator.
        ''' </summary>
        Public Shared Function GetAllExceptionMessages(ByVal Ex As Exception, ByVal Separator As String) As String
            Dim Messages As New List(Of String)
            While Ex IsNot Nothing
                Messages.Add(Ex.Message)
                Ex = Ex.InnerException
            End While
            Return String.Join(Separator, Messages)
        End Function

        ''' <summary>
        ''' Text for HTML or XML: &amp;, &lt;, &gt; and quotes escaped; with LineBreaks each line
        ''' break becomes &lt;br /&gt;.
        ''' </summary>
        Public Shared Function EscapeHTML(ByVal Value As String, Optional ByVal LineBreaks As Boolean = False) As String
            Dim Text As String = Net.WebUtility.HtmlEncode(If(Value, ""))
            If LineBreaks Then Text = Text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, "<br />")
            Return Text
        End Function

        ''' <summary>
        ''' The inside of a JSON string literal: quote, backslash and control characters escaped.
        ''' </summary>
        Public Shared Function EscapeJsonString(ByVal Value As String) As String
            Dim SB As New System.Text.StringBuilder()
            For Each C As Char In If(Value, "")
                Select Case C
                    Case """"c : SB.Append("\""")
                    Case "\"c : SB.Append("\\")
                    Case ControlChars.Cr : SB.Append("\r")
                    Case ControlChars.Lf : SB.Append("\n")
                    Case ControlChars.Tab : SB.Append("\t")
                    Case Else
                        If AscW(C) < 32 Then SB.Append("\u").Append(AscW(C).ToString("x4")) Else SB.Append(C)
                End Select
            Next
            Return SB.ToString()
        End Function

        ''' <summary>
        ''' Text for a DataView filter LIKE pattern: quotes doubled and the wildcards *, % and [ ] taken literally.
        ''' </summary>
        Public Shared Function EscapeDotNetLIKE(ByVal Value As String) As String
            Dim SB As New System.Text.StringBuilder()
            For Each C As Char In If(Value, "")
                Select Case C
                    Case "'"c : SB.Append("''")
                    Case "*"c, "%"c, "["c, "]"c : SB.Append("[").Append(C).Append("]")
                    Case Else : SB.Append(C)
                End Select
            Next
            Return SB.ToString()
        End Function

        ''' <summary>
        ''' The lines that are not empty, one per line.
        ''' </summary>
        Public Shared Function JoinLines(ByVal ParamArray Lines As String()) As String
            Return String.Join(vbCrLf, Lines.Where(Function(L) Not String.IsNullOrWhiteSpace(L)).Select(Function(L) L.Trim()))
        End Function

        ''' <summary>
        ''' Runs of white space become one space; the ends are trimmed.
        ''' </summary>
        Public Shared Function NormalizeSpace(ByVal Value As String) As String
            Return System.Text.RegularExpressions.Regex.Replace(If(Value, ""), "\s+", " ").Trim()
        End Function

        ''' <summary>
        ''' A card number with all but its last four digits masked.
        ''' </summary>
        Public Shared Function MaskCCNumber(ByVal Value As String) As String
            Dim Digits As String = New String(If(Value, "").Where(Function(C) Char.IsDigit(C)).ToArray())
            If Digits.Length <= 4 Then Return Digits
            Return New String("X"c, Digits.Length - 4) & Digits.Substring(Digits.Length - 4)
        End Function

        ''' <summary>
        ''' Sets the query parameter of the URL, replacing its old value or adding it.
        ''' </summary>
        Public Shared Sub SetHttpParameter(ByRef Url As String, ByVal Name As String, ByVal Value As Object)
            Dim Pair As String = Uri.EscapeDataString(Name) & "=" & EscapeURL(Value)
            Dim Pattern As String = "([?&])" & System.Text.RegularExpressions.Regex.Escape(Uri.EscapeDataString(Name)) & "=[^&#]*"
            If System.Text.RegularExpressions.Regex.IsMatch(Url, Pattern) Then
                Url = System.Text.RegularExpressions.Regex.Replace(Url, Pattern, "$1" & Pair.Replace("$", "$$"))
            Else
                Dim Hash As Integer = Url.IndexOf("#"c)
                Dim Fragment As String = If(Hash >= 0, Url.Substring(Hash), "")
                If Hash >= 0 Then Url = Url.Substring(0, Hash)
                Url &= If(Url.Contains("?"), "&", "?") & Pair & Fragment
            End If
        End Sub

        ''' <summary>
        ''' A new, empty file in the temporary folder.
        ''' </summary>
        Public Shared Function MakeTempFileName() As String
            Return IO.Path.GetTempFileName()
        End Function

        ''' <summary>
        ''' True while the control, or a control it sits on, is being edited in a designer.
        ''' </summary>
        Public Shared Function IsDesignerHosted(ByVal Control As Control) As Boolean
            If ComponentModel.LicenseManager.UsageMode = ComponentModel.LicenseUsageMode.Designtime Then Return True
            While Control IsNot Nothing
                If Control.Site IsNot Nothing AndAlso Control.Site.DesignMode Then Return True
                Control = Control.Parent
            End While
            Return False
        End Function

        Public Const THOUSAND As Decimal = 1000D
        Public Const MILLION As Decimal = 1000000D
        Public Const BILLION As Decimal = 1000000000D
        Public Const TRILLION As Decimal = 1000000000000D

        ''' <summary>
        ''' Hex digits of the value, at least Width of them, with leading zeros.
        ''' </summary>
        Public Shared Function PadHexWithZeros(ByVal Value As Integer, ByVal Width As Integer) As String
            Return Hex(Value).PadLeft(Width, "0"c)
        End Function

        ''' <summary>
        ''' The file name and extension of a path, without its folder.
        ''' </summary>
        Public Shared Function Basename(ByVal Filepath As String) As String
            Return IO.Path.GetFileName(Filepath.Replace("\"c, IO.Path.DirectorySeparatorChar))
        End Function

        ''' <summary>
        ''' A user's password is accepted when its hash is the one stored for the user.
        ''' </summary>
        Public Shared Function VerifyPassword(ByVal Password As String, ByVal StoredPassword As String) As Boolean
            Return String.Equals(HashPassword(Password), If(StoredPassword, ""), StringComparison.Ordinal)
        End Function

        ''' <summary>
        ''' The text stored in tbAccess.Password (varchar 50) for a password: the SHA-256 hash of its
        ''' UTF-8 bytes in base 64, always 44 characters ending in one "=".
        ''' </summary>
        Public Shared Function HashPassword(ByVal Password As String) As String
            Using Sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
                Return Convert.ToBase64String(Sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(Password, ""))))
            End Using
        End Function

        ''' <summary>
        ''' Whether a stored password is already in the form HashPassword gives.
        ''' </summary>
        Public Shared Function IsPasswordHash(ByVal StoredPassword As String) As Boolean
            Return System.Text.RegularExpressions.Regex.IsMatch(If(StoredPassword, ""), "^[A-Za-z0-9+/]{43}=$")
        End Function

        ''' <summary>
        ''' The ADO type of a DataTable column type; text for types ADO has no match for.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function DataTypeToAdodbDataTypeEnum(ByVal DataType As Type) As ADODB.DataTypeEnum
            Select Case Type.GetTypeCode(DataType)
                Case TypeCode.Int64 : Return ADODB.DataTypeEnum.adBigInt
                Case TypeCode.Int32 : Return ADODB.DataTypeEnum.adInteger
                Case TypeCode.Int16 : Return ADODB.DataTypeEnum.adSmallInt
                Case TypeCode.Byte : Return ADODB.DataTypeEnum.adUnsignedTinyInt
                Case TypeCode.Single : Return ADODB.DataTypeEnum.adSingle
                Case TypeCode.Double : Return ADODB.DataTypeEnum.adDouble
                Case TypeCode.Decimal : Return ADODB.DataTypeEnum.adDecimal
                Case TypeCode.DateTime : Return ADODB.DataTypeEnum.adDBTimeStamp
                Case TypeCode.Boolean : Return ADODB.DataTypeEnum.adBoolean
            End Select
            If DataType Is GetType(Guid) Then Return ADODB.DataTypeEnum.adGUID
            If DataType Is GetType(Byte()) Then Return ADODB.DataTypeEnum.adVarBinary
            Return ADODB.DataTypeEnum.adVarWChar
        End Function

        Public Shared Function ReturnValue(ByVal Session As Session, ByVal Sql As String) As Object
            Return ReturnValue(Session, Sql, New SqlClient.SqlParameter() {})
        End Function

#End Region

#Region "Dates"

        ''' <summary>
        ''' Parses with the format when one is given (a format ending in a literal Z reads UTC; "u"
        ''' reads the UTC instant with a space or a T before the time), else with the culture's own date forms.
        ''' </summary>
        Public Shared Function TryParseDate(ByVal Value As String, ByVal Format As String, ByVal Culture As CultureInfo, ByRef Result As Date) As Boolean
            If Value Is Nothing Then Return False
            If Format <> "" Then
                Dim Styles As DateTimeStyles = If(Format.EndsWith("'Z'") OrElse Format = "u", DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, DateTimeStyles.None)
                Return Date.TryParseExact(Value.Trim(), If(Format = "u", {Format, "yyyy-MM-dd'T'HH:mm:ss'Z'"}, {Format}), Culture, Styles, Result)
            End If
            Return Date.TryParse(Value.Trim(), Culture, DateTimeStyles.None, Result)
        End Function

        Public Shared Function FormatDate(ByVal Value As Date?, ByVal Format As String, Optional ByVal Culture As CultureInfo = Nothing) As String
            Return If(Value.HasValue, Value.Value.ToString(Format, Culture), "")
        End Function

#End Region

#Region "Code lists"

        <CLSCompliant(False)>
        Public Shared Function GetCustomerType(Session As Session, IncludeInactive As Boolean, GUID As String, CustomerType As String) As ADODB.Recordset
            If GUID <> vbNullString Then
                Return GetCodeList(Session, "tbCustomerType", True, , , "CustomerType", TypeID.idGUID, CustomerTypePK, GUID)
            ElseIf CustomerType <> vbNullString Then
                Return GetCodeList(Session, "tbCustomerType", True, , , "CustomerType", TypeID.idText, "CustomerType", CustomerType, 31)
            Else
                Return GetCodeList(Session, "tbCustomerType", IncludeInactive, , , "CustomerType")
            End If
        End Function

        <CLSCompliant(False)>
        Public Shared Function GetSalesperson(Session As Session, IncludeInactive As Boolean, GUID As String, SalespersonID As String, ReadOnlyFlag As Boolean) As ADODB.Recordset
            If GUID <> vbNullString Then
                Return GetCodeList(Session, "tbSalespersonInfo", True, , , "SalespersonID", TypeID.idGUID, SalespersonPK, GUID, , ReadOnlyFlag)
            ElseIf SalespersonID <> vbNullString Then
                Return GetCodeList(Session, "tbSalespersonInfo", True, , , "SalespersonID", TypeID.idText, "SalespersonID", SalespersonID, 31, ReadOnlyFlag)
            Else
                Return GetCodeList(Session, "tbSalespersonInfo", IncludeInactive, , , "SalespersonID", , , , , ReadOnlyFlag)
            End If
        End Function

        Public Shared Function GetProductClassByGUIDProductClass(Session As Session, GUIDProductClass As String) As DataRow
            Using Cmd As New SqlClient.SqlCommand("SELECT * FROM tbProductClass WHERE GUIDProductClass=@GUIDProductClass", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
                Cmd.Parameters.Add("@GUIDProductClass", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDProductClass)
                Dim Table As DataTable = ReturnDataTable(Cmd, "tbProductClass", False)
                Return If(Table.Rows.Count > 0, Table.Rows(0), Nothing)
            End Using
        End Function

        Public Shared Function GetProductSalesCategoryBySalesCategory(Session As Session, SalesCategoryID As String) As DataRow
            Using Cmd As New SqlClient.SqlCommand("SELECT * FROM tbProductSalesCategory WHERE SalesCategoryID=@SalesCategoryID", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
                Cmd.Parameters.Add("@SalesCategoryID", SqlDbType.VarChar).Value = SalesCategoryID
                Dim Table As DataTable = ReturnDataTable(Cmd, "tbProductSalesCategory", False)
                Return If(Table.Rows.Count > 0, Table.Rows(0), Nothing)
            End Using
        End Function

#End Region

#Region "Files, XML and passwords"

        ''' <summary>
        ''' One value of an INI file; "" when the file, section or key is missing.
        ''' </summary>
        Public Shared Function GetINIString(ByVal Filepath As String, ByVal Section As String, ByVal Key As String) As String
            Dim Lines As List(Of String()) = Nothing
            If Not ApplicationConfiguration.LoadINItoDictionary(Filepath).TryGetValue("[" & Section & "]", Lines) Then Return ""
            Dim Line As String() = Lines.FirstOrDefault(Function(L) String.Equals(L(0), Key, StringComparison.OrdinalIgnoreCase))
            Return If(Line Is Nothing, "", Line(1))
        End Function

        ''' <summary>
        ''' The text of the first node the XPath selects; "" when there is none (or no document).
        ''' </summary>
        Public Shared Function GetXPathValue(ByVal Navigator As XPathNavigator, ByVal XPath As String, Optional ByVal Namespaces As IXmlNamespaceResolver = Nothing) As String
            If Navigator Is Nothing Then Return ""
            Dim Node As XPathNavigator = If(Namespaces Is Nothing, Navigator.SelectSingleNode(XPath), Navigator.SelectSingleNode(XPath, Namespaces))
            Return If(Node Is Nothing, "", Node.Value)
        End Function

        Public Shared Function XPathElementExists(ByVal Navigator As XPathNavigator, ByVal XPath As String, ByVal Namespaces As IXmlNamespaceResolver) As Boolean
            Return XPathElementCount(Navigator, XPath, Namespaces) > 0
        End Function

        Public Shared Function XPathElementCount(ByVal Navigator As XPathNavigator, ByVal XPath As String, ByVal Namespaces As IXmlNamespaceResolver) As Integer
            Return If(Namespaces Is Nothing, Navigator.Select(XPath), Navigator.Select(XPath, Namespaces)).Count
        End Function

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
        Private Structure SHARE_INFO_2
            Public shi2_netname As String
            Public shi2_type As Integer
            Public shi2_remark As String
            Public shi2_permissions As Integer
            Public shi2_max_uses As Integer
            Public shi2_current_uses As Integer
            Public shi2_path As String
            Public shi2_passwd As String
        End Structure

        ''' <summary>
        ''' A path on a mapped network drive as its UNC name (\\server\share\...); any other path
        ''' unchanged.
        ''' </summary>
        Public Shared Function ForceUNCName(ByVal Filepath As String) As String
            If Filepath.StartsWith("\\") Then Return Filepath
            Const UNIVERSAL_NAME_INFO_LEVEL As Integer = 1
            Dim Size As Integer = 1024
            Dim Buffer As IntPtr = Marshal.AllocHGlobal(Size)
            Try
                If WNetGetUniversalName(Filepath, UNIVERSAL_NAME_INFO_LEVEL, Buffer, Size) = 0 Then
                    Return Marshal.PtrToStringUni(Marshal.ReadIntPtr(Buffer))
                End If
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                ' No Windows networking here, so there are no mapped drives either.
            Finally
                Marshal.FreeHGlobal(Buffer)
            End Try
            Return Filepath
        End Function

        ''' <summary>
        ''' Splits \\server\share\rest into the server and the path that the share stands for on
        ''' that server; LocalPath stays "" when the share cannot be read.
        ''' </summary>
        Public Shared Sub GetLocalPath(ByVal UNCPath As String, ByRef ServerName As String, ByRef LocalPath As String)
            Dim Parts As String() = UNCPath.TrimStart("\"c).Split("\"c)
            ServerName = Parts(0)
            LocalPath = ""
            If Parts.Length < 2 Then Return
            Dim Buffer As IntPtr = IntPtr.Zero
            Try
                If NetShareGetInfoW(ServerName, Parts(1), 2, Buffer) = 0 Then
                    Dim Info As SHARE_INFO_2 = CType(Marshal.PtrToStructure(Buffer, GetType(SHARE_INFO_2)), SHARE_INFO_2)
                    LocalPath = IO.Path.Combine(Info.shi2_path, String.Join("\", Parts, 2, Parts.Length - 2))
                End If
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Finally
                If Buffer <> IntPtr.Zero Then NetApiBufferFree(Buffer)
            End Try
        End Sub

        ''' <summary>
        ''' The UTF-8 text encrypted with MD5Crypt under the key, in base 64.
        ''' </summary>
        Public Shared Function EncryptPassword(ByVal Value As String, ByVal Key As String) As String
            If Value = "" Then Return ""
            Return MD5Crypt.Encrypt(System.Text.Encoding.ASCII.GetBytes(Key), System.Text.Encoding.UTF8.GetBytes(Value))
        End Function

        Public Shared Function DecryptPassword(ByVal Value As String, ByVal Key As String) As String
            If Value = "" Then Return ""
            Return System.Text.Encoding.UTF8.GetString(MD5Crypt.DecryptAsBinary(System.Text.Encoding.ASCII.GetBytes(Key), Value))
        End Function

#End Region

#Region "Recordsets and DataTables"

        ''' <summary>
        ''' The DataTable column of each Recordset field that has one (matched by name), so that a
        ''' record is copied into a row field by field.
        ''' </summary>
        Public Class FieldMap
            Friend ReadOnly Fields As New List(Of KeyValuePair(Of Integer, DataColumn))

            <CLSCompliant(False)>
            Public Sub New(ByVal Table As DataTable, ByVal Recordset As ADODB.Recordset)
                For i As Integer = 0 To Recordset.Fields.Count - 1
                    Dim Column As DataColumn = Table.Columns(Recordset.Fields(i).Name)
                    If Column IsNot Nothing Then Fields.Add(New KeyValuePair(Of Integer, DataColumn)(i, Column))
                Next
            End Sub
        End Class

        ''' <summary>
        ''' A DataTable with a column for each field of the recordset, filled with its records.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function RecordsetToDataTable(ByVal Recordset As ADODB.Recordset, ByVal BookmarkToDataRow As Dictionary(Of Object, DataRow), ByVal DataRowToBookmark As Dictionary(Of DataRow, Object), ByVal ClearTable As Boolean, ByVal RecordsetUtilities As ACCTivateAppInterfaces.IRecordsetUtilities) As DataTable
            Dim Table As New DataTable
            For Each Field As ADODB.Field In Recordset.Fields
                Table.Columns.Add(Field.Name, DataExchange.Utilities.DataTypeEnumToType(Field.Type))
            Next
            CopyRecordsetToDataTable(Recordset, Table, ClearTable, BookmarkToDataRow, DataRowToBookmark, RecordsetUtilities)
            Return Table
        End Function

        ''' <summary>
        ''' Adds a row to Table for each record, from the first, into the columns named like the
        ''' fields; ClearTable empties it first, else the rows are appended. The dictionaries, when
        ''' given, map each record's bookmark and its row.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Sub CopyRecordsetToDataTable(ByVal Recordset As ADODB.Recordset, ByVal Table As DataTable, ByVal ClearTable As Boolean, ByVal BookmarkToDataRow As Dictionary(Of Object, DataRow), ByVal DataRowToBookmark As Dictionary(Of DataRow, Object), ByVal RecordsetUtilities As ACCTivateAppInterfaces.IRecordsetUtilities)
            If ClearTable Then Table.Rows.Clear()
            Dim Map As New FieldMap(Table, Recordset)
            If Recordset.BOF AndAlso Recordset.EOF Then Exit Sub
            Recordset.MoveFirst()
            Table.BeginLoadData()
            Do Until Recordset.EOF
                CopyRecordToDataTable(Map, Recordset, Table, BookmarkToDataRow, DataRowToBookmark, RecordsetUtilities)
                Recordset.MoveNext()
            Loop
            Table.EndLoadData()
        End Sub

        ''' <summary>
        ''' Adds the current record to Table as a new row in the record's state: a record not yet
        ''' saved stays added, a changed one is modified from its original values, any other is
        ''' unchanged. So the host's unsaved records are written when the table is saved.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Sub CopyRecordToDataTable(ByVal Map As FieldMap, ByVal Recordset As ADODB.Recordset, ByVal Table As DataTable, ByVal BookmarkToDataRow As Dictionary(Of Object, DataRow), ByVal DataRowToBookmark As Dictionary(Of DataRow, Object), ByVal RecordsetUtilities As ACCTivateAppInterfaces.IRecordsetUtilities)
            Dim Row As DataRow = Table.NewRow()
            Dim Status As Integer = Recordset.Status
            If (Status And ADODB.RecordStatusEnum.adRecModified) <> 0 Then
                For Each Pair In Map.Fields
                    Row(Pair.Value) = Recordset.Fields(Pair.Key).OriginalValue
                Next
                Table.Rows.Add(Row)
                Row.AcceptChanges()
            End If
            CopyRecordToDataRow(Map, Recordset, Row, False, RecordsetUtilities)
            If Row.RowState = DataRowState.Detached Then Table.Rows.Add(Row)
            If (Status And (ADODB.RecordStatusEnum.adRecNew Or ADODB.RecordStatusEnum.adRecModified)) = 0 Then Row.AcceptChanges()
            If BookmarkToDataRow IsNot Nothing Then BookmarkToDataRow(Recordset.Bookmark) = Row
            If DataRowToBookmark IsNot Nothing Then DataRowToBookmark(Row) = Recordset.Bookmark
        End Sub

        ''' <summary>
        ''' Copies the current record's fields into Row; AcceptChanges marks the row unchanged after.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Sub CopyRecordToDataRow(ByVal Map As FieldMap, ByVal Recordset As ADODB.Recordset, ByVal Row As DataRow, ByVal AcceptChanges As Boolean, ByVal RecordsetUtilities As ACCTivateAppInterfaces.IRecordsetUtilities)
            For Each Pair In Map.Fields
                Dim Value As Object = Recordset.Fields(Pair.Key).Value
                Row(Pair.Value) = If(Value Is Nothing, DBNull.Value, Value)
            Next
            If AcceptChanges Then Row.AcceptChanges()
        End Sub

#End Region

    End Class

End Namespace
