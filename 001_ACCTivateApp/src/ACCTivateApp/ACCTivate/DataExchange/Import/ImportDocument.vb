' Turns mapped source rows into import values for an ImportMapping. ShapeRows rekeys each raw row
' by destination column. ConvertRows then applies value conversions, Boolean defaults and key
' lookups to each field, and ImportField coerces one value into an ImportRecord buffer or ADODB
' field. The constructor builds per-column lookup tables once, holding either an in-memory
' dictionary or the column's SQL text, and LookupValue chooses between them on each call. Errors
' travel as Hashtables with Field, Value and Error entries, gathered into ArrayLists that are
' created only when the first error arrives.
Imports ACCTivateApp.ACCTivate.DataExchange.ExportMapping
Imports ACCTivateApp.ACCTivate.DataExchange.Export
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ADODB
Namespace ACCTivateApp.ACCTivate.DataExchange.Import
Public Class ImportDocument
    Implements IImportDocument

    ' Members
    Private m_Session As Session
    Private m_Mapping As ImportMapping
    Private m_Columns As ImpExpColumns
    ''' <summary>
    ''' Each entry is either a Hashtable from lower-cased text to item key, or the column's SQL text
    ''' as a String when the lookup is left to the database; LookupValue tells the two apart by
    ''' type. A column with no entry passes through lookups unchanged.
    ''' </summary>
    Private m_ColumnValues As Collections.Hashtable  ' The name was ambiguous since it held a translation table not values.  Key = Internal name, value = lookup table of value by value
    ''' <summary>
    ''' Only filled for columns given an in-memory table. LookupValue probes it with the lower-cased
    ''' input, so only lower-case entries can match.
    ''' </summary>
    Private m_ColumnKeys As Collections.Hashtable  ' Key = Internal name, value = lookup table of keys by key name; since the original mapping
    ' stores entries with the key name as the key into a lookup of key names by values, we need to reverse the key and value
    Public Shared DefaultConverter As New ValueConverter(Globalization.CultureInfo.CurrentCulture, "", False)
    ''' <summary>
    ''' FieldType codes compared against ImpExpColumn.FieldType. Key and required columns reject
    ''' empty values in ImportField, and key columns whose values come from SQL are always looked up
    ''' through SQL.
    ''' </summary>
    Public Const ftPrimaryKey = "K"
    Public Const ftRequiredField = "R"
    Public Const ftOptionalField = "O"

    ''' <summary>
    ''' Builds the lookup tables once, so each later row lookup is a hash probe or a single query.
    ''' Boolean columns get no table and so pass through LookupValue untouched.
    ''' </summary>
    Public Sub New(ByVal Session As Session, ByVal Mapping As ImportMapping)

        m_Session = Session
        m_Mapping = Mapping
        m_Columns = Mapping.Columns
        m_ColumnValues = New Collections.Hashtable
        m_ColumnKeys = New Collections.Hashtable

        Dim i As Integer
        Dim Column As ImpExpColumn

        For i = 0 To Columns.GetInternalColumnCount() - 1
            Column = Columns.Items(i)
            If Column.DataType <> "Boolean" Then

                ' Get a lookup table of values for this column that lacks duplicate values
                Dim UseSql As Boolean

                ' For SQL-sourced values, key columns always stay in SQL, while other columns are
                ' counted and loaded in memory when the query returns 1000 rows or fewer. For
                ' example, a non-key column whose query returns 400 rows is loaded, and one
                ' returning 5000 rows stays as SQL.
                If Column.ValuesAreFromSql AndAlso Column.Values <> "" Then

                    ' First check the Fieldtype
                    UseSql = True
                    If Column.FieldType <> ftPrimaryKey Then
                        ' Wraps the column's query as a subquery so that any SELECT can be
                        ' counted; construction runs one such query per qualifying column.
                        Dim Count As Integer = Session.Connections.ReturnValue("SELECT COUNT(*) FROM (" & Column.Values & ") Subquery", Nothing)
                        If Count <= 1000 Then UseSql = False
                    End If

                Else
                    UseSql = False
                End If

                ' Storing the SQL string instead of a Hashtable is what later sends LookupValue to
                ' LookupSqlValue.
                If UseSql Then

                    ' It might be too big of a lookup table
                    m_ColumnValues(Column.InternalName) = Column.Values

                Else

                    Dim Values As Collections.Hashtable = Column.GetValuesAsInvertedDictionary()
                    ' A Nothing result leaves no value entry, so LookupValue returns values for
                    ' this column unchanged.
                    If Values IsNot Nothing Then m_ColumnValues(Column.InternalName) = Values

                    ' Get a hash of key valuess by key name
                    m_ColumnKeys(Column.InternalName) = Column.GetKeysAsDictionary()

                End If

            End If
        Next


    End Sub

    #Region "IImportDocument Implementation"

    Public Property Session As Session
        Get
            Return m_Session
        End Get
        Set(ByVal value As Session)
            m_Session = value
        End Set
    End Property
    Private Property IImportDocument_Session As ISession Implements IImportDocument.Session
        Get
            Return Session
        End Get
        Set(ByVal value As ISession)
            Session = value
        End Set
    End Property

    Public ReadOnly Property ColumnKeys As Collections.Hashtable ' Hash of hash; key = column name; value = hash of key names by keys
        Get
            Return m_ColumnKeys
        End Get
    End Property

    Public ReadOnly Property ColumnValues As Collections.Hashtable ' Hash of hash; key = column name; value = hash of values by keys
        Get
            Return m_ColumnValues
        End Get
    End Property

    Public ReadOnly Property Mapping As ImportMapping
        Get
            Return m_Mapping
        End Get
    End Property
    Private ReadOnly Property IImportDocument_Mapping As IImportMapping Implements IImportDocument.Mapping
        Get
            Return Mapping
        End Get
    End Property

    Public ReadOnly Property Columns As ImpExpColumns
        Get
            Return m_Columns
        End Get
    End Property
    Private ReadOnly Property IImportDocument_Columns As IImpExpColumns Implements IImportDocument.Columns
        Get
            Return Columns
        End Get
    End Property

    ''' <summary>
    ''' Runs conversions and the Boolean default first, then maps the result to an item key. An
    ''' empty result skips the lookup, and an internal name with no column returns the converted
    ''' value.
    ''' </summary>
    Public Function ApplyValueLookupsAndConversions(ByVal InternalName As String, ByVal Value As String) As String Implements IImportDocument.ApplyValueLookupsAndConversions

        ' Applies conversions into item keys and values.  This routine also returns the item key given a value

        Value = ApplyConversionsAndDefaultValue(Mapping, "", InternalName, Value)

        If Value <> "" Then

            Dim Column As ImpExpColumn = Columns.GetImpExpColumn("", InternalName)

            If Column IsNot Nothing Then Value = LookupValue(InternalName, Column.DisplayName, Value, Column.ConstrainValuesToList)

        End If

        Return Value
    End Function

    ''' <summary>
    ''' Resolves Value to an item key. Keys are checked first, so an input that is already a key
    ''' wins over a display value; display values come next, then the unmatched rules. Example: with
    ''' key A1 and value apple mapping to A1, both "a1" and "Apple" yield "A1". Failures are raised
    ''' as exceptions carrying the message, which ConvertRow records.
    ''' </summary>
    Private Function LookupValue(ByVal InternalName As String, ByVal InternalColumnDisplayName As String, ByVal Value As String, ByVal ConstrainValuesToList As Boolean) As String Implements IImportDocument.LookupValue

        If ColumnValues.Contains(InternalName) Then
            ' A String entry means the constructor left this column's values in SQL.
            If VarType(ColumnValues.Item(InternalName)) = VariantType.String Then
                Value = LookupSqlValue(Session, InternalColumnDisplayName, Value, ColumnValues(InternalName), Mapping.Columns.GetImpExpColumn("", InternalName).ConstrainValuesToList)
            Else

                ' Get the hashes of values and keys for this column
                Dim InvertedDictionary As Collections.Hashtable = ColumnValues(InternalName)
                Dim KeysDictionary As Collections.Hashtable = ColumnKeys(InternalName)

                ' The part after the first "|" is the column name; ReDim makes index 1 exist so
                ' that the test below stays in range.
                Dim AltInternalName() As String = Split(InternalName, "|")
                ReDim Preserve AltInternalName(1)

                If Value = "" Then
                    Value = ""
                ElseIf KeysDictionary.Contains(LCase(Value)) Then
                    Value = KeysDictionary(LCase(Value))
                ElseIf InvertedDictionary.Contains(LCase(Value)) Then
                    ' A DBNull entry marks a display value the table treats as ambiguous, so no
                    ' single key can be chosen.
                    If IsDBNull(InvertedDictionary(LCase(Value))) Then

                        Err.Raise(1, , InternalColumnDisplayName & " is ambiguous")

                    Else

                        Value = InvertedDictionary(LCase(Value))

                    End If
                ElseIf ConstrainValuesToList Then

                    ' Unmatched values fail only when the column is constrained. Otherwise a
                    ' column name starting with "_" keeps the raw value and any other column
                    ' blanks it, so "Customer|_Notes" keeps "xyz" while "Customer|Class" turns it
                    ' into "".
                    Err.Raise(1, , InternalColumnDisplayName & " is not a valid choice")

                ElseIf Not AltInternalName(1).StartsWith("_") Then

                    ' Allow a value with no item key
                    Value = ""

                End If
            End If
        End If

        Return Value
    End Function

    ''' <summary>
    ''' Fills two outputs: OutConvertedRow gets the value after conversions and the Boolean default
    ''' only, and OutRow also gets the looked-up key. A failing field is recorded and the loop moves
    ''' on, so other fields still convert and the failing field is absent from OutRow.
    ''' </summary>
    Private Sub ConvertRow(ByRef Errors As Collections.ArrayList, ByVal InShapedRow As Collections.Hashtable, ByVal OutRow As Collections.Hashtable, ByVal OutConvertedRow As Collections.Hashtable)

        Dim Key As Object

        ' For each column in shaped row, convert it and put it into the out row
        For Each Key In InShapedRow.Keys
            Try
                OutConvertedRow(Key) = ApplyConversionsAndDefaultValue(Mapping, "", Key, InShapedRow(Key))
                OutRow(Key) = ApplyValueLookupsAndConversions(Key, InShapedRow(Key))
            Catch ex As Exception
                ' Errors is ByRef because AddErrorObject creates the list on the first error.
                AddErrorObject(Errors, CreateErrorObject(m_Columns.GetDisplayName("", Key), InShapedRow(Key), ex.Message))
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Appends exactly one entry to each of the three output lists per input row, so index n in
    ''' Errors, OutRows and OutConvertedRows always refers to input row n.
    ''' </summary>
    Public Sub ConvertRows(ByVal Errors As Collections.ArrayList, ByVal InShapedRows As Collections.ArrayList, ByVal OutRows As Collections.ArrayList, ByVal OutConvertedRows As Collections.ArrayList) Implements IImportDocument.ConvertRows

        ' Convert each row

        Dim Row As Collections.Hashtable
        Dim ConvertedRow As Collections.Hashtable
        Dim RowErrors As Collections.ArrayList

        For Each Row In InShapedRows
            ' Reset for each row, so a row without errors adds Nothing to Errors and keeps the
            ' positions aligned.
            RowErrors = Nothing
            ConvertedRow = New Collections.Hashtable
            Dim OutRow As New Collections.Hashtable
            ConvertRow(RowErrors, Row, OutRow, ConvertedRow)

            Errors.Add(RowErrors)
            OutRows.Add(OutRow)
            OutConvertedRows.Add(ConvertedRow)

        Next

    End Sub

    ''' <summary>
    ''' Internal columns with no mapping stay "", while a mapped column whose source field is
    ''' missing from Row gets Nothing from the Hashtable lookup.
    ''' </summary>
    Private Function ShapeRow(ByVal Row As Collections.Hashtable) As Collections.Hashtable
        ' Shape a row into the same shape as the mapping by destination field.  Make sure there is a key in shaped
        ' Row for each column in the import document.  Use an empty string if the column is not in the row

        Dim Key As Object
        Dim i As Integer
        Dim ShapedRow As New Collections.Hashtable

        ' Create a map of "Destination" to "SourceField"
        Dim DestinationMap As New Collections.Hashtable
        For i = 0 To Columns.GetInternalColumnCount - 1
            ShapedRow(Columns.Items(i).InternalName) = ""
        Next
        Dim MappingRecords As Recordset = Mapping.GetColumnMappings
        ' Only top-level mappings with Source 0 feed the destination map.
        MappingRecords.Filter = "SubdocumentID = '' AND Source = 0"
        If MappingRecords.RecordCount > 0 Then
            MappingRecords.MoveFirst()
            While Not MappingRecords.EOF
                ' Hashtable.Add throws on a duplicate key, so two mappings to the same Destination
                ' raise an exception here.
                DestinationMap.Add(MappingRecords.Fields("Destination").Value, MappingRecords.Fields("SourceField").Value)
                MappingRecords.MoveNext()
            End While
        End If

        ' Convert the row
        For Each Key In DestinationMap.Keys
            ' Example: a mapping to Destination "Customer|CustID" from SourceField "ID" copies
            ' Row("ID") into ShapedRow("Customer|CustID").
            ShapedRow(Key) = Row(DestinationMap(Key))
        Next

        Return ShapedRow

    End Function

    ''' <summary>
    ''' Keeps input order, producing one shaped row per input row.
    ''' </summary>
    Public Function ShapeRows(ByVal Rows As Collections.ArrayList) As Collections.ArrayList Implements IImportDocument.ShapeRows

        Dim Row As Collections.Hashtable
        Dim ShapedRows As New Collections.ArrayList

        For Each Row In Rows

            ShapedRows.Add(ShapeRow(Row))

        Next

        Return ShapedRows

    End Function

    ''' <summary>
    ''' Writes one row to tbImportErrors per call, keeping only the first 250 characters of the
    ''' message. An empty session id skips logging and returns "".
    ''' </summary>
    Public Function LogImportError(ByVal GUIDImportSession As String, ByVal Row As Integer, ByVal Field As String, ByVal Value As String, ByVal ErrorMsg As String) As String Implements IImportDocument.LogImportError

        If GUIDImportSession = "" Then
            Return ""
        Else

            Dim GUID As String = Common.GetGUID()
            ' The WHERE 1 = 0 query returns no rows but yields an updatable recordset with the
            ' table's columns, ready for AddNew.
            Dim ErrorsRs As Recordset = Me.Session.Connections.ReturnRS("Select * from tbImportErrors Where 1 = 0", CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdText, False)
            ErrorsRs.AddNew()
            ErrorsRs.Fields("TemplateID").Value = Mapping.TemplateID
            ErrorsRs.Fields("GUIDImportSession").Value = GUIDImportSession
            ErrorsRs.Fields("RowNumber").Value = Row
            ErrorsRs.Fields("SourceField").Value = Field
            ErrorsRs.Fields("FieldValue").Value = Value
            ErrorsRs.Fields("Error").Value = Microsoft.VisualBasic.Left(ErrorMsg, 250)
            ErrorsRs.Update()
            ErrorsRs.Close()

            Return GUID

        End If


    End Function

    Public Function GetDisplayNameFromInternalName(ByVal SubdocumentID As String, ByVal InternalName As String) As String Implements IImportDocument.GetDisplayNameFromInternalName

        Return Columns.GetImpExpColumn(SubdocumentID, InternalName).DisplayName

    End Function

    ''' <summary>
    ''' Builds the state for the mapping's DocumentID, with the other constructor arguments empty.
    ''' </summary>
    Public Function CreateImportState() As ImportState Implements IImportDocument.CreateImportState

        Dim Output As New ImportState(Session, "", m_Mapping.DocumentID, "")

        ' Load conversions since default conversions may not be loaded
        Output.Template.Document.LoadConversions(Output.Log)

        Return Output

    End Function

    ''' <summary>
    ''' Row is keyed by "Table|Column" internal names; the value is coerced into Record only when
    ''' Mapping.ValueSupplied reports it as present.
    ''' </summary>
    Public Sub CoerceIfValueSupplied(ByVal ImportState As ImportState, ByVal TableName As String, ByVal ColumnName As String, ByVal Record As DataRow, ByVal Row As Collections.Hashtable, ByVal WriteToDb As Boolean)

        If Mapping.ValueSupplied(TableName & "|" & ColumnName, Row, Record) Then
            Utilities.CoerceADODotNet(ImportState.Converter, ImportState.Log, Record, Record.Table.Columns(ColumnName), Row(TableName & "|" & ColumnName), WriteToDb, True, "")
        End If

    End Sub

    ''' <summary>
    ''' Relies on the implicit Object-to-String conversion and returns False when that conversion
    ''' throws.
    ''' </summary>
    Public Shared Function CanConvertToString(ByVal Value As Object) As Boolean

        Try
            Dim str As String = Value
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Function IImportDocument_CanConvertToString(ByVal Value As Object) As Boolean Implements IImportDocument.CanConvertToString
        Return CanConvertToString(Value)
    End Function

    ''' <summary>
    ''' ConvertRow collects these error objects and ImportField returns them; they are keyed Field,
    ''' Value and Error.
    ''' </summary>
    Public Shared Function CreateErrorObject(ByVal Field As String, ByVal Value As String, ByVal Description As String) As Collections.Hashtable

        Dim ErrObject As New Collections.Hashtable
        ErrObject("Field") = Field
        ErrObject("Value") = Value
        ErrObject("Error") = Description

        Return ErrObject

    End Function
    Private Function IImportDocument_CreateErrorObject(ByVal Field As String, ByVal Value As String, ByVal Description As String) As Collections.Hashtable Implements IImportDocument.CreateErrorObject
        Return CreateErrorObject(Field, Value, Description)
    End Function

    ''' <summary>
    ''' Returns Nothing on success or when the column is not an import column, and an error object
    ''' otherwise. InternalName must have the form "Table|Column". Coercion runs with ThrowException
    ''' False, so its failures are found by comparing the log's error count before and after, and
    ''' are reported with the last logged note. Any other exception is caught and its message is
    ''' used.
    ''' </summary>
    Public Shared Function ImportField(ByVal Mapping As ImportMapping, ByVal Records As ImportRecords, ByVal Value As String, ByVal InternalName As String, ByVal WriteToDb As Boolean) As Collections.Hashtable

        Dim Output As Collections.Hashtable
        Dim DisplayName As String = ""

        Try

            Dim ErrorObj As Collections.Hashtable = Nothing

            Dim LogErrorCount As Integer = Mapping.Log.Errors.Count
            Dim Columns As ImpExpColumns = Mapping.GetImpExpColumns()
            If Not Columns.GetImportColumnExists("", InternalName) Then
                Return Nothing
            End If
            Dim Column As ImpExpColumn = Columns.GetImpExpColumn("", InternalName)
            Dim AltInternalName() As String = Split(InternalName, "|")
            Dim TableName As String = AltInternalName(0)
            Dim ColumnName As String = AltInternalName(1)

            DisplayName = Column.DisplayName

            ' Exclude empty required or key fields
            If Column.FieldType.IsIn({ftRequiredField, ftPrimaryKey}) And Value = "" Then
                Return CreateErrorObject(DisplayName, Value, DisplayName & " cannot be empty")
            End If

            ' Do the actual import
            Dim ImportRecord As ImportRecord = Records(TableName)
            ' Bulk mode writes into the record's value buffer by column index, reading the result
            ' back through the ByRef OutValue. Otherwise the ADODB field is written directly.
            If ImportRecord.InBulkMode Then
                Dim Index As Integer = ImportRecord(ColumnName)
                Dim OutValue As Object = ImportRecord.Value(Index)
                CoerceIntoVariable(Mapping.Log, DisplayName, OutValue, ImportRecord.FieldType(Index), ImportRecord.FieldAttributes(Index), ImportRecord.FieldDefinedSize(Index), Value, WriteToDb, True, "", False)
                ImportRecord.Value(Index) = OutValue
            Else

                CoerceIntoDatabaseField(Mapping.Log, DisplayName, ImportRecord.rs.Fields(ColumnName), Value, WriteToDb, True, "", False, "", False)

            End If

            ' Create an error object if there was an error
            If Mapping.Log.Errors.Count > LogErrorCount Then

                ErrorObj = CreateErrorObject(DisplayName, Value, Mapping.Log.Errors(Mapping.Log.Errors.Count - 1).Item("Note"))
            End If

            Output = ErrorObj
        Catch ex As Exception

            Output = CreateErrorObject(DisplayName, Value, ex.Message)
        End Try

        Return Output

    End Function

    ''' <summary>
    ''' Nothing is ignored, so callers can pass ImportField's result straight in. The list is
    ''' created only on the first real error, leaving Errors as Nothing for an error-free run.
    ''' </summary>
    Public Shared Sub AddErrorObject(ByRef Errors As Collections.ArrayList, ByVal ErrorObj As Collections.Hashtable)

        If ErrorObj IsNot Nothing Then
            ' Make it so the Errors arraylist is always created regardless
            If Errors Is Nothing Then Errors = New Collections.ArrayList
            Errors.Add(ErrorObj)
        End If
    End Sub
    Private Sub IImportDocument_AddErrorObject(ByRef Errors As Collections.ArrayList, ByVal ErrorObj As Collections.Hashtable) Implements IImportDocument.AddErrorObject
        AddErrorObject(Errors, ErrorObj)
    End Sub
    ''' <summary>
    ''' Adds each non-Nothing entry in order, and allocates Errors only if at least one entry is
    ''' added.
    ''' </summary>
    Public Shared Sub AddErrorObjects(ByRef Errors As Collections.ArrayList, ByVal ErrorObjs As Collections.ArrayList)

        If ErrorObjs IsNot Nothing Then
            Dim i As Integer
            For i = 0 To ErrorObjs.Count - 1
                AddErrorObject(Errors, ErrorObjs(i))
            Next
        End If
    End Sub
    Private Sub IImportDocument_AddErrorObjects(ByRef Errors As Collections.ArrayList, ByVal ErrorObjs As Collections.ArrayList) Implements IImportDocument.AddErrorObjects
        AddErrorObjects(Errors, ErrorObjs)
    End Sub
    ''' <summary>
    ''' Returns the same object that was added to the list.
    ''' </summary>
    Public Shared Function AddError(ByRef Errors As Collections.ArrayList, ByVal Field As String, ByVal Value As String, ByVal Description As String) As Collections.Hashtable
        ' Add an error to an error list
        Dim ErrorObject As Collections.Hashtable = CreateErrorObject(Field, Value, Description)
        AddErrorObject(Errors, ErrorObject)
        Return ErrorObject

    End Function
    Private Function IImportDocument_AddError(ByRef Errors As Collections.ArrayList, ByVal Field As String, ByVal Value As String, ByVal Description As String) As Collections.Hashtable Implements IImportDocument.AddError
        Return AddError(Errors, Field, Value, Description)
    End Function

    ''' <summary>
    ''' Builds one case-insensitive lookup that answers both display values and keys with the
    ''' original key. For values, the first key seen wins, and a key entry always replaces a value
    ''' entry with the same lower-cased text. Example: {A1: "Apple", B2: "a1"} gives apple, a1 and
    ''' b2 mapping to A1, A1 and B2, in either visiting order.
    ''' </summary>
    Public Shared Function InvertDictionary(ByVal Dictionary As Collections.Hashtable) As Collections.Hashtable

        ' Create a dictionary with the values of Dictionary as the keys of their keys, and each key of Dictionary
        ' as a key of itself, but make the keys case insenstive.

        Dim Original As Object
        Dim Result As New Collections.Hashtable
        Dim OriginalKey As Object

        For Each OriginalKey In Dictionary.Keys
            Original = Dictionary.Item(OriginalKey)
            If Not Result.Contains(LCase(Original)) Then
                ' The value of the dictionary becomes the key
                Result.Add(LCase(Original), OriginalKey)
            End If
            If Result.Contains(LCase(OriginalKey)) Then
                ' Remove the previously added key
                Result.Remove(LCase(OriginalKey))
            End If
            Result.Add(LCase(OriginalKey), OriginalKey)
        Next

        Return Result

    End Function
    Private Function IImportDocument_InvertDictionary(ByVal Dictionary As Collections.Hashtable) As Collections.Hashtable Implements IImportDocument.InvertDictionary
        Return InvertDictionary(Dictionary)
    End Function

    ''' <summary>
    ''' Matching is case-insensitive, and the first conversion whose FromValue matches wins.
    ''' Example: with ("Y" to "True") listed before ("y" to "Yes"), the input "y" returns "True".
    ''' With no list or no match the value is returned unchanged.
    ''' </summary>
    Public Shared Function ApplyConversions(ByVal Mapping As ImportMapping, ByVal SubdocumentID As String, ByVal InternalName As String, ByVal Value As String) As String

        ' Get a list of conversions
        Dim Conversions As List(Of ImportMapping.FieldConversion) = Mapping.GetConversionList(SubdocumentID, InternalName)
        If Conversions IsNot Nothing Then

            ' Apply the first conversion
            For Each Conversion As ImportMapping.FieldConversion In Conversions
                If LCase(Value) = LCase(Conversion.FromValue) Then
                    Return Conversion.ToValue
                End If
            Next

        End If

        ' Don't apply a conversion
        Return Value

    End Function
    Private Function IImportDocument_ApplyConversions(ByVal SubdocumentID As String, ByVal InternalName As String, ByVal Value As String) As String Implements IImportDocument.ApplyConversions
        Return ApplyConversions(Mapping, SubdocumentID, InternalName, Value)
    End Function

    ''' <summary>
    ''' Only an empty value after conversion on a Boolean column is replaced, by the column's
    ''' default value; empty values of other types stay "". InternalName must name an existing
    ''' column when the value is empty.
    ''' </summary>
    Public Shared Function ApplyConversionsAndDefaultValue(ByVal Mapping As ImportMapping, ByVal SubdocumentID As String, ByVal InternalName As String, ByVal Value As String) As String

        Value = ApplyConversions(Mapping, SubdocumentID, InternalName, Value)

        If Value = "" Then

            Dim Columns As ImpExpColumns = Mapping.GetImpExpColumns()
            Dim Column As ImpExpColumn = Columns.GetImpExpColumn("", InternalName)

            ' Boolean repairs
            If Column.DataType = "Boolean" Then Return Column.DefaultValue


        End If

        Return Value

    End Function
    Private Function IImportDocument_ApplyConversionsAndDefaultValue(ByVal SubdocumentID As String, ByVal InternalName As String, ByVal Value As String) As String Implements IImportDocument.ApplyConversionsAndDefaultValue
        Return ApplyConversionsAndDefaultValue(Mapping, SubdocumentID, InternalName, Value)
    End Function

    ''' <summary>
    ''' Turns a lookup key into text: Nothing or DBNull gives "", a Guid gives the braced "B"
    ''' format, and anything else uses the String conversion.
    ''' </summary>
    Private Shared Function ConvertToString(ByVal SqlValue As Object) As String
        If SqlValue Is Nothing OrElse IsDBNull(SqlValue) Then
            Return ""
        ElseIf TypeOf SqlValue Is Guid Then
            Return DirectCast(SqlValue, Guid).ToString("B")
        Else
            Return CType(SqlValue, String)
        End If
    End Function

    ''' <summary>
    ''' Looks Value up through the column's SQL, which must yield [Key] and [Value] columns. It
    ''' returns the single matching key, returns "" when nothing matches and the column is
    ''' unconstrained, and reports ambiguity or an invalid choice otherwise.
    ''' </summary>
    Public Shared Function LookupSqlValue(ByVal Session As Session, ByVal InternalColumnDisplayName As String, ByVal Value As String, ByVal ValuesSqlStatement As String, ByVal ConstrainValuesToList As Boolean) As String

        ' For performance reasons, allow GUIDCustomer to be found from CustID
        Dim Command As New Data.SqlClient.SqlCommand

        ' Exact text match against one known statement. For customer columns, Value is first tried
        ' as a CustID, and a single hit skips the general lookup; otherwise the general lookup
        ' runs on a fresh command.
        If ValuesSqlStatement = "SELECT DISTINCT GUIDCustomer As [Key], FullName As Value From Customer" Then

            Command.CommandText = "SELECT GUIDCustomer As [Key] FROM Customer WHERE CustID = @Value"
            Command.Parameters.Add("Value", SqlDbType.VarChar).Value = Value
            Dim dt As DataTable = Session.Connections.ReturnDataTable(Command, "Customer", False)
            If dt.Rows.Count = 1 Then Return ConvertToString(dt.Rows(0).Item("Key"))
            Command = New Data.SqlClient.SqlCommand

        End If

        ' The TRY branch matches @Value against [Key]. Only if that statement raises an error, for
        ' example when Value cannot convert to the key's type, does the CATCH branch match against
        ' [Value]. A Key query that simply finds no rows does not fall back.
        Command.CommandText = "BEGIN TRY SELECT [Key] FROM (" & ValuesSqlStatement & ") NestedStatement WHERE [Key] = @Value END TRY BEGIN CATCH SELECT DISTINCT [Key], [Value] FROM (" & ValuesSqlStatement & ") NestedStatement WHERE [Value] = @Value END CATCH"
        Command.Parameters.Add("Value", SqlDbType.VarChar).Value = Value
        Try
            Dim DataSet As DataSet = Session.Connections.ReturnDataSet(Command, New String(-1) {}, False)
            ' The last result set is read so that, when the CATCH branch ran, its rows are the
            ' ones used.
            Dim Lookup As DataTable = DataSet.Tables.Item(DataSet.Tables.Count - 1)
            If Lookup.Rows.Count > 1 Then
                Throw New ACCTivateException(InternalColumnDisplayName & " is ambiguous")
            ElseIf Lookup.Rows.Count = 1 Then
                Return ConvertToString(Lookup.Rows(0).Item("Key"))
            ElseIf ConstrainValuesToList Then
                Throw New ACCTivateException(InternalColumnDisplayName & " is not a valid choice")
            End If
        Catch ex As Exception
            Throw New ACCTivateException(InternalColumnDisplayName & " is not valid")
        End Try

        Return ""

    End Function
    Private Function IImportDocument_LookupSqlValue(ByVal Session As ISession, ByVal InternalColumnDisplayName As String, ByVal Value As String, ByVal ValuesSqlStatement As String, ByVal ConstrainValuesToList As Boolean) As String Implements IImportDocument.LookupSqlValue
        Return LookupSqlValue(CType(Session, Session), InternalColumnDisplayName, Value, ValuesSqlStatement, ConstrainValuesToList)
    End Function

    ''' <summary>
    ''' Clones the recordset so that the filter and cursor moves leave the caller's recordset alone,
    ''' then counts pending records whose Status has the adRecModified bit. The assert checks
    ''' batch-optimistic locking in debug builds only.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Function CountModifiedRecords(ByVal rs As Recordset) As Integer

        ' In batch updating, a status of adRecModified cannot be distinguished from a record that has
        ' only been resynched unless the recordset is sorted.
        Debug.Assert(rs.LockType = LockTypeEnum.adLockBatchOptimistic)

        rs = rs.Clone(LockTypeEnum.adLockUnspecified)
        rs.Filter = FilterGroupEnum.adFilterPendingRecords
        Dim Count As Integer
        If rs.RecordCount > 0 Then
            rs.MoveFirst()
            While Not rs.EOF
                If (rs.Status And RecordStatusEnum.adRecModified) = RecordStatusEnum.adRecModified Then
                    Count += 1
                End If
                rs.MoveNext()
            End While
        End If
        Return Count

    End Function
    <CLSCompliant(False)>
    Private Function IImportDocument_CountModifiedRecords(ByVal rs As Recordset) As Integer Implements IImportDocument.CountModifiedRecords
        Return CountModifiedRecords(rs)
    End Function
    ''' <summary>
    ''' Works like CountModifiedRecords but tests the adRecNew bit, so it counts pending records
    ''' added in the batch.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Function CountNewRecords(ByVal rs As Recordset) As Integer

        ' In batch updating, a status of adRecModified cannot be distinguished from a record that has
        ' only been resynched unless the recordset is sorted.
        Debug.Assert(rs.LockType = LockTypeEnum.adLockBatchOptimistic)

        rs = rs.Clone(LockTypeEnum.adLockUnspecified)
        rs.Filter = FilterGroupEnum.adFilterPendingRecords
        Dim Count As Integer
        If rs.RecordCount > 0 Then
            rs.MoveFirst()
            While Not rs.EOF
                If (rs.Status And RecordStatusEnum.adRecNew) = RecordStatusEnum.adRecNew Then
                    Count += 1
                End If
                rs.MoveNext()
            End While
        End If
        Return Count

    End Function
    <CLSCompliant(False)>
    Private Function IImportDocument_CountNewRecords(ByVal rs As Recordset) As Integer Implements IImportDocument.CountNewRecords
        Return CountNewRecords(rs)
    End Function

    ''' <summary>
    ''' Verifies Value against the type, nullability and size before writing. It writes into Result
    ''' only when that check logged no new errors and WriteToDb is set, so WriteToDb False gives a
    ''' validation-only pass. Nullability comes from the adFldIsNullable attribute bit.
    ''' </summary>
    <CLSCompliant(False)>
    Private Shared Sub CoerceIntoVariable(ByVal Log As Log, ByVal DisplayName As String, ByRef Result As Object, ByVal FieldType As DataTypeEnum, ByVal FieldAttributes As FieldAttributeEnum, ByVal DefinedSize As Integer, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional ByVal NullStringValue As String = "", Optional ByVal ThrowException As Boolean = True)

        Dim LogCount As Integer = Log.Errors.Count

        Utilities.VerifyCoercionVariable(DefaultConverter, Log, Utilities.DataTypeEnumToType(FieldType), (FieldAttributes And FieldAttributeEnum.adFldIsNullable) = FieldAttributeEnum.adFldIsNullable, DefinedSize, Value, CoerceNullStringValueToNull, NullStringValue)

        If Log.Errors.Count = LogCount And WriteToDb Then
            Utilities.WriteValueIntoVariable(DefaultConverter, Result, Utilities.DataTypeEnumToType(FieldType), (FieldAttributes And FieldAttributeEnum.adFldIsNullable) = FieldAttributeEnum.adFldIsNullable, DefinedSize, Value, CoerceNullStringValueToNull, NullStringValue)
        End If

        ' Throw an exception if there was an error
        If ThrowException Then
            If Log.Errors.Count > LogCount Then
                ' The message carries only the latest logged note, prefixed by the display name.
                Throw New ACCTivateWarningException(DisplayName & ": " & Log.Errors(Log.Errors.Count - 1).Item("Note"))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Uses a fresh Log, so a failure is reported only through the thrown exception.
    ''' </summary>
    <CLSCompliant(False)>
    Private Sub CoerceIntoVariable(ByVal DisplayName As String, ByRef Result As Object, ByVal FieldType As DataTypeEnum, ByVal FieldAttributes As FieldAttributeEnum, ByVal DefinedSize As Integer, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional ByVal NullStringValue As String = "") Implements IImportDocument.CoerceIntoVariable
        CoerceIntoVariable(New Log, DisplayName, Result, FieldType, FieldAttributes, DefinedSize, Value, WriteToDb, CoerceNullStringValueToNull, NullStringValue, True)
    End Sub

    ''' <summary>
    ''' Mirrors CoerceIntoVariable for a live ADODB Field. It also gathers the warnings logged
    ''' during this call into the ByRef Warnings string, joined with CR LF, and shows each in a
    ''' message box when PromptToTruncate is set.
    ''' </summary>
    <CLSCompliant(False)>
    Private Shared Sub CoerceIntoDatabaseField(ByVal Log As Log, ByVal DisplayName As String, ByVal Field As Field, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional ByVal NullStringValue As String = "", Optional ByRef PromptToTruncate As Boolean = False, Optional ByRef Warnings As String = "", Optional ByVal ThrowException As Boolean = True)

        Dim LogCount As Integer = Log.Errors.Count

        ' Only warnings logged after this point belong to this field
        Dim WarningCount As Integer = Log.Warnings.Count

        ' Set the warnings (truncation) string to nothing
        Warnings = ""

        Utilities.VerifyCoercionADODB(DefaultConverter, Log, Field, Value, CoerceNullStringValueToNull, NullStringValue)

        If Log.Errors.Count = LogCount And WriteToDb Then
            Utilities.WriteValueADODB(DefaultConverter, Field, Value, CoerceNullStringValueToNull, NullStringValue)
        End If

        ' Collect the warnings
        For i As Integer = WarningCount To Log.Warnings.Count - 1
            Dim Warning As Data.DataRowView = Log.Warnings(i)
            If PromptToTruncate Then MsgBox(DisplayName & ": " & Warning("Note"))
            If Warnings <> "" Then Warnings = Warnings & Chr(13) & Chr(10)
            Warnings = Warnings & Warning("Note")
        Next

        If ThrowException Then
            If Log.Errors.Count > LogCount Then
                Throw New ACCTivateWarningException(DisplayName & ": " & Log.Errors(Log.Errors.Count - 1).Item("Note"))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Uses a fresh Log, so failures surface only as the thrown exception, and warnings only
    ''' through Warnings or the message boxes.
    ''' </summary>
    <CLSCompliant(False)>
    Private Sub CoerceIntoDatabaseField(ByVal DisplayName As String, ByVal Field As Field, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional ByVal NullStringValue As String = "", Optional ByRef PromptToTruncate As Boolean = False, Optional ByRef Warnings As String = "") Implements IImportDocument.CoerceIntoDatabaseField
        CoerceIntoDatabaseField(New Log, DisplayName, Field, Value, WriteToDb, CoerceNullStringValueToNull, NullStringValue, PromptToTruncate, Warnings, True)
    End Sub

#End Region

End Class

End Namespace
