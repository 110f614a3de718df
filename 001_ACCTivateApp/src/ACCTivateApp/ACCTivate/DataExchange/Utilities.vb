Option Explicit On
Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class Utilities
	''' <summary>
	''' Returns True when assigning Value to a String variable succeeds; if the implicit conversion
	''' raises, On Error jumps to L0 and the function ends with its default result, False.
	''' </summary>
	Private Shared Function CanConvertToString(Value As Object) As Boolean
		On Error GoTo L0
		Dim Str As String = Value
		Return True
L0:
	End Function

	''' <summary>
	''' Maps an ADODB column type to the .NET type used by the conversion methods. Text types, and
	''' any type not listed in the Case arms (binary ones, for example), fall through to String.
	''' Every type returned here has a branch in WriteValueIntoVariable.
	''' </summary>
	<CLSCompliant(False)>
	Public Shared Function DataTypeEnumToType(ByVal FieldType As ADODB.DataTypeEnum) As System.Type
		Select Case FieldType
			Case ADODB.DataTypeEnum.adLongVarChar, ADODB.DataTypeEnum.adLongVarWChar, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adChar
				Return GetType(String)
			Case ADODB.DataTypeEnum.adBigInt
				Return GetType(Long)
			Case ADODB.DataTypeEnum.adInteger
				Return GetType(Integer)
			Case ADODB.DataTypeEnum.adSmallInt
				Return GetType(Short)
			Case ADODB.DataTypeEnum.adTinyInt
				Return GetType(Byte)
			Case ADODB.DataTypeEnum.adSingle
				Return GetType(Single)
			Case ADODB.DataTypeEnum.adDouble
				Return GetType(Double)
			Case ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDecimal, ADODB.DataTypeEnum.adNumeric
				Return GetType(Decimal)
			Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime, ADODB.DataTypeEnum.adDBTimeStamp
				Return GetType(Date)
			Case ADODB.DataTypeEnum.adGUID
				Return GetType(System.Guid)
			Case ADODB.DataTypeEnum.adBoolean
				Return GetType(Boolean)
			Case Else : Return GetType(String)
		End Select
	End Function

	''' <summary>
	''' Converts Value to FieldType and stores it in Result, which callers seed with the column's
	''' current value. Branches that use a TryParse leave Result unchanged when parsing fails, while
	''' the integer branches use Parse and raise instead. The Coerce methods call this only after
	''' VerifyCoercionVariable logged no new error; that check rejects empty values for non-nullable
	''' columns other than strings and Booleans.
	''' </summary>
	Public Shared Sub WriteValueIntoVariable(ByVal Converter As IConvert, ByRef Result As Object, ByVal FieldType As System.Type, ByVal Nullable As Boolean, ByVal DefinedSize As Long, ByVal Value As Object, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional ByVal NullStringValue As String = "")
		' A value counts as empty when it is DBNull or, with coercion on, when its text form
		' (Value & "") equals NullStringValue.
		Dim IsEmpty As Boolean = IsDBNull(Value) OrElse (CoerceNullStringValueToNull AndAlso (Value & "" = NullStringValue))
		' Emptiness is tested before type, so an empty value in a nullable column becomes DBNull
		' whatever its type, and only non-nullable Booleans get the False default.
		If IsEmpty And Nullable Then
            Result = DBNull.Value
        ElseIf IsEmpty AndAlso FieldType Is GetType(Boolean) Then
            Result = False
        ElseIf FieldType Is GetType(String) Then
            ' Left takes an Integer length, so sizes above Int32.MaxValue are capped. Negative
            ' sizes, such as DataColumn.MaxLength's -1 for no limit, become unlimited.
            If DefinedSize < 0 Or DefinedSize > 2147483647 Then DefinedSize = 2147483647
            ' Truncation happens before Trim, so the stored text can end up shorter than
            ' DefinedSize: with size 4, "  abc" becomes "  ab" and then "ab".
            Result = Trim(Left(ConvertLineFeeds(Value), DefinedSize))
        ElseIf FieldType Is GetType(Long) Then
            ' NumberStyles.Any accepts signs, thousands separators, currency symbols and
            ' parentheses per Converter's culture, so under en-US "1,234" parses to 1234. Text
            ' that still fails raises here rather than being skipped.
            Result = System.Int64.Parse(Value, Global.System.Globalization.NumberStyles.Any, Converter.CultureInfo.NumberFormat)
        ElseIf FieldType Is GetType(Integer) Then
            Result = System.Int32.Parse(Value, Global.System.Globalization.NumberStyles.Any, Converter.CultureInfo.NumberFormat)
        ElseIf FieldType Is GetType(Short) Then
            Result = System.Int16.Parse(Value, Global.System.Globalization.NumberStyles.Any, Converter.CultureInfo.NumberFormat)
        ElseIf FieldType Is GetType(Byte) Then
            Result = System.Byte.Parse(Value, Global.System.Globalization.NumberStyles.Any, Converter.CultureInfo.NumberFormat)
        ElseIf FieldType Is GetType(Double) Then
            Dim d As Double
            ' On failure Result keeps the value the caller passed in, so the column is left as it
            ' was.
            If Converter.TryParseDouble(Value, d) Then Result = d
        ElseIf FieldType Is GetType(Single) Then
            Dim s As Single
            If Converter.TryParseSingle(Value, s) Then Result = s
        ElseIf FieldType Is GetType(Decimal) Then
            Dim m As Decimal
            If Converter.TryParseDecimal(Value, m) Then Result = m
        ElseIf FieldType Is GetType(Date) Then
            Dim d As Date
            ' Date values are taken as they are and strings go through Converter.TryParseDate; any
            ' other type leaves Result unchanged.
            If TypeOf Value Is Date Then
                Result = Value
            ElseIf TypeOf Value Is String Then
                If Converter.TryParseDate(Value, d) Then Result = d
            End If
        ElseIf FieldType Is GetType(Guid) Then
            ' Strings are passed through Common.StringToDBGUID before assignment; any other value,
            ' a Guid included, is stored as given.
            If TypeOf Value Is String Then
                Value = Common.StringToDBGUID(Value)
            End If
            Result = Value
        ElseIf FieldType Is GetType(Boolean) Then
            ' Only non-empty values reach this branch, since empty ones were already mapped to
            ' DBNull or False above.
            Result = CBoolean(Value, False)
        Else
            ' Reached only for DataColumn types outside the list above, such as a byte-array
            ' column; ADODB fields never get here because DataTypeEnumToType returns only handled
            ' types.
            Throw New ACCTivateException("Unknown database field type: " & FieldType.Name)
        End If
	End Sub

	''' <summary>
	''' Starts from the field's current value, so a failed float, decimal or date parse leaves the
	''' field unchanged. Nullability comes from testing the adFldIsNullable bit of Field.Attributes.
	''' </summary>
	<CLSCompliant(False)>
	Public Shared Sub WriteValueADODB(ByVal Converter As IConvert, ByVal Field As ADODB.Field, ByVal Value As Object, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional NullStringValue As String = "")
		Dim Result As Object = Field.Value
		WriteValueIntoVariable(Converter, Result, DataTypeEnumToType(Field.Type), (Field.Attributes And ADODB.FieldAttributeEnum.adFldIsNullable) <> 0, Field.DefinedSize, Value, CoerceNullStringValueToNull, NullStringValue)
		' A Guid result is turned back into its text form with DBGUIDToString before it is
		' assigned to the field.
		If TypeOf Result Is System.Guid Then Result = DBGUIDToString(Result)
		Field.Value = Result
	End Sub

	''' <summary>
	''' ADO.NET counterpart of WriteValueADODB. The column's DataType, AllowDBNull and MaxLength
	''' take the place of the ADODB type, attribute bit and DefinedSize, and the row's current cell
	''' value seeds Result.
	''' </summary>
	Public Shared Sub WriteValueADODotNet(ByVal Converter As IConvert, ByVal Row As System.Data.DataRow, ByVal Field As System.Data.DataColumn, ByVal Value As Object, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional NullStringValue As String = "")
		Dim Result As Object = Row.Item(Field)
		WriteValueIntoVariable(Converter, Result, Field.DataType, Field.AllowDBNull, Field.MaxLength, Value, CoerceNullStringValueToNull, NullStringValue)
	    Row.Item(Field) = Result
    End Sub

	'''Checks to see that the value can be safely converted to the desired type at run time.
	Public Shared Sub VerifyCoercionVariable(ByVal Converter As IConvert, ByVal Log As Log, ByVal FieldType As System.Type, ByVal Nullable As Boolean, ByVal DefinedSize As Long, ByVal Value As Object, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional NullStringValue As String = "")
		' Walks the same branches as WriteValueIntoVariable but only tests the value, discarding
		' parse results. It logs an ErrorNote where the write would fail and a WarningNote where
		' it would truncate. It uses the same number styles and Converter culture, so a value that
		' passes here converts the same way in the write step.
		Dim IsEmpty As Boolean = IsDBNull(Value) OrElse (CoerceNullStringValueToNull AndAlso (Value & "" = NullStringValue))
		If IsEmpty AndAlso (Nullable OrElse FieldType Is GetType(Boolean)) Then 'OK: Coerced to null for null-accepting columns or default value false for Boolean columns
		ElseIf IsEmpty And Not FieldType Is GetType(String) Then
			Log.LogNote("Cannot be empty or null", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
		ElseIf FieldType Is GetType(String) Then
			If Not CanConvertToString(Value) Then Log.LogNote("String expected", ACCTivate.DataExchange.Log.EntryType.ErrorNote) : Exit Sub
			' Line feeds are converted before measuring, so the length checked is that of the text
			' the write step will truncate.
			Value = ConvertLineFeeds(Value)
			If DefinedSize < 0 Or DefinedSize > 2147483647 Then DefinedSize = 2147483647 'Limit length for text fields that do not specify lengths
			' Example: with DefinedSize 10, a 12-character value logs this warning, and
			' WriteValueIntoVariable later keeps only the first 10 characters before trimming.
			If Len(Value) > DefinedSize Then Log.LogNote("Exceeds maximum length of " & DefinedSize & " characters.  Value will be truncated.", ACCTivate.DataExchange.Log.EntryType.WarningNote)
		ElseIf FieldType Is GetType(Long) Then
			Dim Result As Long
			' Matches the write step's Int64.Parse call, so a value accepted here will not raise
			' there; the other integer branches pair up the same way.
			If System.Int64.TryParse(Value, Global.System.Globalization.NumberStyles.Any, Converter.CultureInfo.NumberFormat, Result) Then
			Else : Log.LogNote("Not a long integer", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			End If
		ElseIf FieldType Is GetType(Integer) Then
			Dim Result As Integer
			If System.Int32.TryParse(Value, Global.System.Globalization.NumberStyles.Any, Converter.CultureInfo.NumberFormat, Result) Then
			Else : Log.LogNote("Not an integer", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			End If
		ElseIf FieldType Is GetType(Short) Then
			Dim Result As Short
			If System.Int16.TryParse(Value, Global.System.Globalization.NumberStyles.Any, Converter.CultureInfo.NumberFormat, Result) Then
			Else : Log.LogNote("Not a short integer", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			End If
		ElseIf FieldType Is GetType(Byte) Then
			Dim Result As Byte
			If System.Byte.TryParse(Value, Global.System.Globalization.NumberStyles.Any, Converter.CultureInfo.NumberFormat, Result) Then
			Else : Log.LogNote("Not a byte", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			End If
		ElseIf FieldType Is GetType(Single) Then
			Dim Result As Single
			If Converter.TryParseSingle(Value, Result) Then
			Else : Log.LogNote("Not a single precision floating point number", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			End If
		ElseIf FieldType Is GetType(Double) Then
			Dim Result As Double
			If Converter.TryParseDouble(Value, Result) Then
			Else : Log.LogNote("Not a double precision floating point number", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			End If
		ElseIf FieldType Is GetType(Decimal) Then
			Dim Result As Decimal
			If Converter.TryParseDecimal(Value, Result) Then
			Else : Log.LogNote("Not a number", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			End If
		ElseIf FieldType Is GetType(Date) Then
			Dim Result As Date
			' A value already of type Date needs no check, and values that are neither Date nor
			' String are not logged as errors here.
			If TypeOf Value Is Date Then
			ElseIf TypeOf Value Is String Then
				If Converter.TryParseDate(Value, Result) Then
				Else : Log.LogNote("Date must be formatted " & If(Converter.DateTimeFormat = "", "in the system's short date/time format", "as """ & Converter.DateTimeFormat & """") & ". Please adjust date format in template options.", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
				End If
			Else
			End If
		ElseIf FieldType Is GetType(Guid) Then
			' Guid values are converted to text first, so IsGUID checks a single representation.
			If TypeOf Value Is Guid Then Value = DBGUIDToString(Value)
			If Not IsGUID(Value) Then
				Log.LogNote("Not a GUID", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			Else
			End If
		ElseIf FieldType Is GetType(Boolean) Then
			If Not IsBoolean(Value) Then
				Log.LogNote("Not a yes/no value", ACCTivate.DataExchange.Log.EntryType.ErrorNote)
			Else
			End If
		End If
	End Sub

	''' <summary>
	''' Derives type, nullability and size from the ADODB field exactly as WriteValueADODB does, so
	''' the check and the write agree on the column's rules.
	''' </summary>
	<CLSCompliant(False)>
	Public Shared Sub VerifyCoercionADODB(ByVal Converter As IConvert, ByVal Log As Log, ByVal Field As ADODB.Field, ByVal Value As Object, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional NullStringValue As String = "")
		VerifyCoercionVariable(Converter, Log, DataTypeEnumToType(Field.Type), (Field.Attributes And ADODB.FieldAttributeEnum.adFldIsNullable) <> 0, Field.DefinedSize, Value, CoerceNullStringValueToNull, NullStringValue)
	End Sub

	''' <summary>
	''' Derives the column's rules exactly as WriteValueADODotNet does, so the check and the write
	''' treat the DataColumn alike.
	''' </summary>
	Private Shared Sub VerifyCoercionADODotNet(ByVal Converter As IConvert, ByVal Log As Log, ByVal Row As System.Data.DataRow, ByVal Field As System.Data.DataColumn, ByVal Value As Object, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional NullStringValue As String = "")
		VerifyCoercionVariable(Converter, Log, Field.DataType, Field.AllowDBNull, Field.MaxLength, Value, CoerceNullStringValueToNull, NullStringValue)
	End Sub

    ''' <summary>
    ''' Verify-then-write for a bare variable. The error count is taken before verification, and the
    ''' write runs only if WriteToDb is set and no new error was logged, so WriteToDb False gives a
    ''' validation-only pass. Example: with 3 errors already logged, verifying "abc" for Integer
    ''' adds "Not an integer", the count becomes 4 and Result keeps its incoming value.
    ''' </summary>
    Public Shared Sub CoerceVariable(ByVal Converter As IConvert, ByVal Log As Log, ByRef Result As Object, ByVal FieldType As System.Type, ByVal Nullable As Boolean, ByVal DefinedSize As Long, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional NullStringValue As String = "")
		Dim LogCount As Integer = Log.Errors.Count
		VerifyCoercionVariable(Converter, Log, FieldType, Nullable, DefinedSize, Value, CoerceNullStringValueToNull, NullStringValue)
        If WriteToDb And LogCount = Log.Errors.Count Then WriteValueIntoVariable(Converter, Result, FieldType, Nullable, DefinedSize, Value, CoerceNullStringValueToNull, NullStringValue)
	End Sub

	''' <summary>
	''' Same verify-then-write sequence applied to an ADODB field; only notes that land in
	''' Log.Errors change the compared count and block the write.
	''' </summary>
	<CLSCompliant(False)>
	Public Shared Sub CoerceADODB(ByVal Converter As IConvert, ByVal Log As Log, ByVal Field As ADODB.Field, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional NullStringValue As String = "")
		Dim LogCount As Integer = Log.Errors.Count
		VerifyCoercionADODB(Converter, Log, Field, Value, CoerceNullStringValueToNull, NullStringValue)
        If WriteToDb And LogCount = Log.Errors.Count Then WriteValueADODB(Converter, Field, Value, CoerceNullStringValueToNull, NullStringValue)
    End Sub

	''' <summary>
	''' Same verify-then-write sequence applied to one DataRow cell.
	''' </summary>
	Public Shared Sub CoerceADODotNet(ByVal Converter As IConvert, ByVal Log As Log, ByVal Row As System.Data.DataRow, ByVal Field As System.Data.DataColumn, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional NullStringValue As String = "")
		Dim LogCount As Integer = Log.Errors.Count
		VerifyCoercionADODotNet(Converter, Log, Row, Field, Value, CoerceNullStringValueToNull, NullStringValue)
        If WriteToDb And LogCount = Log.Errors.Count Then WriteValueADODotNet(Converter, Row, Field, Value, CoerceNullStringValueToNull, NullStringValue)
    End Sub

    ''' <summary>
    ''' File.CreateText creates or overwrites Mapping.txt in the given directory, and the Using
    ''' block closes the file even if building the summary raises.
    ''' </summary>
    Public Shared Sub LogTemplateMapping(ByVal Session As Session, ByVal TemplateLogDirectory As String, ByVal TemplateID As String)
		Using Stream As System.IO.StreamWriter = System.IO.File.CreateText(TemplateLogDirectory & "\Mapping.txt")
			GenerateTemplateSummary(Session, Stream, TemplateID)
		End Using
	End Sub

	''' <summary>
	''' Renders the same summary into memory and returns it as a string instead of writing a file.
	''' </summary>
	Public Shared Function GenerateTemplateSummary(ByVal Session As Session, ByVal TemplateID As String) As String
        Using Stream As New System.IO.StringWriter
            GenerateTemplateSummary(Session, Stream, TemplateID)
            Stream.Flush()
            Return Stream.ToString
        End Using
    End Function

    ''' <summary>
    ''' Runs three batches of SELECT statements for one template over a single SqlCommand. The name
    ''' arrays passed to ReturnDataSet list the result sets in the order the statements appear, so
    ''' adding or reordering a SELECT needs a matching change in the names.
    ''' </summary>
    Public Shared Sub GenerateTemplateSummary(ByVal Session As Session, ByVal OutStream As System.IO.TextWriter, ByVal TemplateID As String)
        Dim Data As System.Data.DataSet
        Dim ChangedData As System.Data.DataSet
        Dim RemovedData As System.Data.DataSet
        Dim Command As New System.Data.SqlClient.SqlCommand
        Dim CommandText As String

		CommandText = "SELECT * FROM tbImport WHERE TemplateID = @TemplateID " &
			"SELECT * FROM ImportTemplateOptions WHERE TemplateID = @TemplateID ORDER BY [TemplateID], [OptionGroup], [Option] " &
			"SELECT * FROM ImportNamespace WHERE TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Source], [Prefix] " &
			"SELECT * FROM ImportTable WHERE TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Source], [TableName] " &
			"SELECT * FROM ImportSourceFile WHERE TemplateID = @TemplateID ORDER BY [TemplateID], [Source] " &
			"SELECT * FROM ImportSourceFields WHERE TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Source], [Match], [Name] " &
			"SELECT * FROM ImportMap WHERE TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Destination] " &
			"SELECT * FROM ImportConversion WHERE TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Destination], [FromValue] " &
			"SELECT [TemplateID], [Code], [AcctivateBaseID], [AcctivateID], [WebBaseID], [WebID] FROM tbImportCodeConversion WHERE TemplateID = @TemplateID ORDER BY [TemplateID], [Code], [AcctivateBaseID], [AcctivateID], [WebBaseID], [WebID]"
		Command.CommandText = CommandText
        ' The parameter is added once and stays on the command, so the later batches, which only
        ' replace CommandText and still use @TemplateID, need no new parameter.
        Command.Parameters.Add("TemplateID", SqlDbType.VarChar).Value = TemplateID
        Data = Session.Connections.ReturnDataSet(Command, {"Import", "Template Options", "Namespaces", "Tables", "Source Files", "Source Fields", "Mappings", "Conversions", "Code Conversions"}, False)
        ' These two columns are dropped from the source-file table before formatting so they never
        ' appear in the summary; Columns.Remove raises if either column is missing from the query
        ' result.
        Data.Tables("Source Files").Columns.Remove("Password")
        Data.Tables("Source Files").Columns.Remove("EncryptionKey")

		' This batch keeps only rows whose Override flag is non-zero, listing what the template
		' adds or changes.
		CommandText = " SELECT * FROM ImportTemplateOptions WHERE Override <> 0 AND TemplateID = @TemplateID ORDER BY [TemplateID], [OptionGroup], [Option] " &
						"SELECT * FROM ImportNamespace WHERE Override <> 0 AND TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Source], [Prefix] " &
						"SELECT * FROM ImportTable WHERE Override <> 0 AND TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Source], [TableName] " &
						"SELECT * FROM ImportSourceFields WHERE Override <> 0 AND TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Source], [Match], [Name] " &
						"SELECT * FROM ImportMap WHERE Override <> 0 AND TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Destination] " &
						"SELECT * FROM ImportConversion WHERE Override <> 0 AND TemplateID = @TemplateID ORDER BY [TemplateID], [SubdocumentID], [Destination], [FromValue]"
		Command.CommandText = CommandText
        ChangedData = Session.Connections.ReturnDataSet(Command, {"Added/Modified Template Options", "Added/Modified Namespaces", "Added/Modified Tables", "Added/Modified Source Fields", "Added/Modified Mappings", "Added/Modified Conversions"}, False)

        ' Each query in this batch left-joins a default table to the template's own table and
        ' keeps rows where the template side is NULL. These are defaults for the template's
        ' document and source file type that have no matching template row. Each default is
        ' matched on its own key columns, such as OptionGroup and Option here.
        CommandText = "SELECT imp.TemplateID, doc.* FROM tbImport imp INNER JOIN tbImportSourceFile src ON src.TemplateID = imp.TemplateID INNER JOIN tbImportDocumentOptions doc ON doc.DocumentID = imp.DocumentID AND doc.FileType = src.FileType LEFT OUTER JOIN tbImportDefaultOptions dft ON dft.DocumentID = doc.DocumentID AND dft.FileType = src.FileType AND dft.[Option] = doc.[Option] AND dft.[OptionGroup] = doc.[OptionGroup] LEFT OUTER JOIN tbImportTemplateOptions opt ON opt.TemplateID = imp.TemplateID AND opt.[OptionGroup] = doc.[OptionGroup] AND opt.[Option] = doc.[Option] WHERE imp.TemplateID = @TemplateID AND opt.TemplateID IS NULL"
        CommandText &= " SELECT imp.TemplateID, dft.* FROM tbImportDefaultNamespace dft INNER JOIN tbImport imp ON imp.DocumentID = dft.DocumentID INNER JOIN tbImportSourceFile src ON src.TemplateID = imp.TemplateID AND src.FileType = dft.FileType LEFT OUTER JOIN tbImportNamespace ns ON ns.TemplateID = imp.TemplateID AND ns.SubdocumentID = dft.SubdocumentID AND ns.Prefix = dft.Prefix WHERE imp.TemplateID = @TemplateID AND ns.TemplateID IS NULL"
        CommandText &= " SELECT imp.TemplateID, dft.* FROM tbImportDefaultTable dft INNER JOIN tbImport imp ON imp.DocumentID = dft.DocumentID INNER JOIN tbImportSourceFile src ON src.TemplateID = imp.TemplateID AND src.FileType = dft.FileType LEFT OUTER JOIN tbImportTable tbl ON tbl.TemplateID = imp.TemplateID AND tbl.SubdocumentID = dft.SubdocumentID AND tbl.Source = src.Source AND tbl.TableName = dft.TableName WHERE imp.TemplateID = @TemplateID AND tbl.TemplateID IS NULL"
        CommandText &= " SELECT imp.TemplateID, dft.* FROM tbImportDefaultSourceFields dft INNER JOIN tbImport imp ON imp.DocumentID = dft.DocumentID INNER JOIN tbImportSourceFile src ON src.TemplateID = imp.TemplateID AND src.FileType = dft.FileType LEFT OUTER JOIN tbImportSourceFields fld ON fld.TemplateID = imp.TemplateID AND fld.SubdocumentID = dft.SubdocumentID AND fld.Source = src.Source AND fld.Name = dft.Name AND fld.Match = dft.Match AND fld.[Select] = dft.[Select] WHERE imp.TemplateID = @TemplateID AND fld.TemplateID IS NULL"
        CommandText &= " SELECT imp.TemplateID, dft.* FROM tbImportDefaultMap dft INNER JOIN tbImport imp ON imp.DocumentID = dft.DocumentID INNER JOIN tbImportSourceFile src ON src.TemplateID = imp.TemplateID AND src.FileType = dft.FileType LEFT OUTER JOIN tbImportMap map ON map.TemplateID = imp.TemplateID AND map.SubdocumentID = dft.SubdocumentID AND map.Source = src.Source AND map.Destination = dft.Destination WHERE imp.TemplateID = @TemplateID AND map.TemplateID IS NULL"
        CommandText &= " SELECT imp.TemplateID, dft.* FROM tbImportDefaultConversion dft INNER JOIN tbImport imp ON imp.DocumentID = dft.DocumentID INNER JOIN tbImportSourceFile src ON src.TemplateID = imp.TemplateID AND src.FileType = dft.FileType LEFT OUTER JOIN tbImportConversion conv ON conv.TemplateID = imp.TemplateID AND conv.SubdocumentID = dft.SubdocumentID AND conv.Destination = dft.Destination AND conv.FromValue = dft.FromValue WHERE imp.TemplateID = @TemplateID AND conv.TemplateID IS NULL"
        Command.CommandText = CommandText
        RemovedData = Session.Connections.ReturnDataSet(Command, {"Removed Option Defaults", "Removed Namespace Defaults", "Removed Table Defaults", "Removed Source Field Defaults", "Removed Map Defaults", "Removed Conversion Defaults"}, False)

        ' All three DataSets go through the same formatter with empty tables skipped, so sections
        ' with no rows are omitted.
        FormatDataSet(OutStream, Data, True)
        FormatDataSet(OutStream, ChangedData, True)
        FormatDataSet(OutStream, RemovedData, True)
		OutStream.Flush()
	End Sub

	''' <summary>
	''' String-returning wrapper around the TextWriter overload below.
	''' </summary>
	Public Shared Function FormatDataSet(ByVal Data As System.Data.DataSet, ByVal SkipEmptyTables As Boolean) As String
		Using Stream As New System.IO.StringWriter
			FormatDataSet(Stream, Data, SkipEmptyTables)
			Stream.Flush()
			Return Stream.ToString
		End Using
	End Function

	''' <summary>
	''' Writes each table as fixed-width text: a title underlined with "=", a header row, a dashed
	''' rule, one line per row, then three blank lines.
	''' </summary>
	Public Shared Sub FormatDataSet(ByVal OutStream As System.IO.TextWriter, ByVal Data As System.Data.DataSet, ByVal SkipEmptyTables As Boolean)
		Dim I As Integer
		For Each Table As System.Data.DataTable In Data.Tables
			Dim ColumnWidth As New List(Of Integer)
			If SkipEmptyTables AndAlso Table.Rows.Count <= 0 Then
				'Don't write anything
			Else
				'Determine column widths
				ColumnWidth.Clear()
				' Widths start at each column name's length and grow to the longest cell text as
				' rendered by CStr2, so headers and values line up; e.g. a "Qty" column holding 5
				' and 120 gets width 3.
				For Each Column As System.Data.DataColumn In Table.Columns
					ColumnWidth.Add(Column.ColumnName.Length)
				Next
				For Each Row As System.Data.DataRow In Table.Rows
					For I = 0 To Table.Columns.Count - 1
						If CStr2(Row.Item(I)).Length > ColumnWidth(I) Then ColumnWidth(I) = CStr2(Row.Item(I)).Length
					Next
				Next
				'Write table header
				OutStream.WriteLine(Table.TableName)
				OutStream.WriteLine(New String("="c, Table.TableName.Length))
				OutStream.WriteLine()

				'Write table column names
				For I = 0 To Table.Columns.Count - 1
					If I <> 0 Then OutStream.Write(" ")
					Dim Value As String = Table.Columns(I).ColumnName
					Dim Width As Integer = ColumnWidth(I)
					' TypeCode values SByte through Decimal cover the integer, floating-point and
					' Decimal types, which are right-aligned, while everything else is
					' left-aligned; continuing the example, 5 prints as "  5".
					If System.Type.GetTypeCode(Table.Columns(I).DataType) >= TypeCode.SByte AndAlso System.Type.GetTypeCode(Table.Columns(I).DataType) <= TypeCode.Decimal Then
						OutStream.Write(Value.PadLeft(Width))
					Else
						OutStream.Write(Value.PadRight(Width))
					End If
				Next
				OutStream.WriteLine()

				'Write line
				For I = 0 To Table.Columns.Count - 1
					' Dashes replace the single spaces between columns, so the rule is exactly as
					' wide as the data lines.
					If I <> 0 Then OutStream.Write("-")
					OutStream.Write(New String("-"c, ColumnWidth(I)))
				Next
				OutStream.WriteLine()

				' Only reachable when SkipEmptyTables is False, because otherwise empty tables are
				' skipped entirely.
				If Table.Rows.Count = 0 Then OutStream.WriteLine("No records.")
				'Write table data
				For Each Row As System.Data.DataRow In Table.Rows
					For I = 0 To Table.Columns.Count - 1
						If I <> 0 Then OutStream.Write(" ")
						Dim Value As String = CStr2(Row.Item(I))
						Dim Width As Integer = ColumnWidth(I)
						If System.Type.GetTypeCode(Table.Columns(I).DataType) >= TypeCode.SByte AndAlso System.Type.GetTypeCode(Table.Columns(I).DataType) <= TypeCode.Decimal Then
							OutStream.Write(Value.PadLeft(Width))
						Else
							OutStream.Write(Value.PadRight(Width))
						End If
					Next
					OutStream.WriteLine()
				Next

				OutStream.WriteLine()
				OutStream.WriteLine()
				OutStream.WriteLine()
			End If
		Next
	End Sub

	''' <summary>
	''' Gives the text used for both width measurement and output: DBNull shows as "&lt;NULL&gt;",
	''' byte arrays as "&lt;BINARY&gt;" and Guids in braced "B" format. Anything else converts
	''' implicitly to String.
	''' </summary>
	Private Shared Function CStr2(ByVal Value As Object) As String
		If IsDBNull(Value) Then Return "<NULL>"
		If TypeOf Value Is Byte() Then Return "<BINARY>"
		If TypeOf Value Is Guid Then Return CType(Value, Guid).ToString("B")
		Return Value
	End Function

End Class
End Namespace
