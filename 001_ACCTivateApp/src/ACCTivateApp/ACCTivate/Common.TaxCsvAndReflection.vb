' Gathers shared helpers for tax-table lookups, CSV handling, DataTable copying, reflection-based
' member access and exception reporting. Tax lookups pick a key (GUID, text ID or list ID) and
' pass it to GetCodeList, which builds one parameterised ADO query and opens it through the
' session's connections. SplitCSV and the JoinCSV overloads are inverse in their quoting: joined
' fields are wrapped in double quotes with inner quotes doubled, and SplitCSV undoes that. The
' typed SetProperty overloads funnel into one routine that finds the member through a per-type
' cache, infers a target type, converts the value and writes it. Instance wrappers forward to
' shared methods so that the ICommon interface can reach them.
Option Explicit On
Option Strict On

Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Data.SqlClient
Imports System.Reflection
Imports ADODB
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate
    Partial Public Class Common
        Implements ICommon

        ' This function uses an ADO.NET query to get the TaxIDs for a given TaxCategory
        Public Shared Function GetTaxIDsByCategory(Connections As Connections, TaxCategoryPK As String) As System.Data.DataTable
            ' An empty key becomes a GUID-formatted string so that ToAdoDotNetGuid always receives
            ' a value in GUID form rather than an empty one.
            If TaxCategoryPK = "" Then TaxCategoryPK = "{00000000-0000-0000-0000-000000000000}"
            Using cm As New SqlCommand
                ' The LEFT OUTER JOIN keeps tax IDs that have no vendor, with null vendor columns,
                ' and ordering by IsTaxOnTax ascending puts rows with the lower flag value first.
                cm.CommandText = "SELECT * FROM tbTaxID LEFT OUTER JOIN tbVendor ON tbTaxID.GUIDTaxVendor = tbVendor.GUIDVendor WHERE GUIDTaxID IN (SELECT GUIDTaxID FROM tbTaxCatDefinition WHERE GUIDTaxCategory = @GUIDTaxCategory) ORDER BY IsTaxOnTax"
                cm.Parameters.Add("@GUIDTaxCategory", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(TaxCategoryPK)
                Return Connections.ReturnDataTable(cm, "TaxIDs", False)
            End Using
        End Function


        ''' <summary>
        ''' Returns a recordset allowing for editing
        ''' </summary>
        ''' <param name="Table">The table to return</param>
        ''' <param name="StatusField">The name of the status field used to determine active/inactive items</param>
        ''' <param name="IncludeInactive">If False, the recordset will be filtered such that only active items are returned</param>
        ''' <param name="FindFieldType">The type of data in the find field</param>
        ''' <param name="FindField">If specified, the field to search for the item</param>
        ''' <param name="ReadOnlyFlag">If True, creates a read-only recordset. Otherwise, create a read/write one.</param>
        ''' <returns>The corresponding recordset</returns>
        Private Shared Function GetCodeList(Session As Session, Table As String, Optional IncludeInactive As Boolean = True, Optional StatusField As String = "Status", Optional ReturnFields As String = "*", Optional OrderBy As String = "", Optional FindFieldType As TypeID = TypeID.idNone, Optional FindField As String = "", Optional ID As String = "", Optional Size As Integer = 0, Optional ReadOnlyFlag As Boolean = True, Optional InCYMADB As Boolean = True) As Recordset 'InCYMADB parameter added so that it can be used in the Common interface
            ' Builds a query of the form SELECT fields FROM table [WHERE ...] [ORDER BY ...]; the
            ' single "?" placeholder is filled positionally by the one parameter appended below.
            Dim Cmd As New Command
            Dim RS As New Recordset
            Dim Where As String = ""

            ' Example: IncludeInactive False with a GUID lookup on GUIDTaxID gives " Status<>0 AND
            ' GUIDTaxID=?", which becomes "... FROM tbTaxID WHERE Status<>0 AND  GUIDTaxID=?".
            If Not IncludeInactive Then Where &= " " & StatusField & "<>0"
            If FindFieldType <> TypeID.idNone Then
                If Where <> "" Then Where &= " AND "
                Where &= " " & FindField & "=?"
            End If

            ' No parameter is appended for idNone, which matches the WHERE clause having no
            ' placeholder in that case; ListID values are sent as varchar of size 20 and free text
            ' uses the caller's Size.
            Select Case FindFieldType
                Case TypeID.idGUID
                    Cmd.Parameters.Append(Cmd.CreateParameter("GUID", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, ID))
                Case TypeID.idListID
                    Cmd.Parameters.Append(Cmd.CreateParameter("ListID", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 20, ID))
                Case TypeID.idText
                    Cmd.Parameters.Append(Cmd.CreateParameter("GUID", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Size, ID))
            End Select

            Cmd.CommandText = "SELECT " & ReturnFields & " FROM " & Table & If(Where = "", "", " WHERE" & Where)
            If OrderBy <> "" Then Cmd.CommandText &= " ORDER BY " & OrderBy

            ' The finished SQL text passes through the application's table remapping before it is
            ' executed, so the table names given here are the ones RemapTables receives.
            Cmd.CommandText = Session.Application.RemapTables(Cmd.CommandText)
            ' Both paths use a static client-side cursor; read-only callers get a locked-down
            ' recordset, while others get batch-optimistic locking, under which ADO holds edits on
            ' the client until they are sent as a batch.
            If ReadOnlyFlag Then Return Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
            Return Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockBatchOptimistic, CommandTypeEnum.adCmdText, True)
        End Function

        ''' <summary>
        ''' Forwards straight to the company object, so lookup rules and failure behaviour are those
        ''' of Session.Company.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function GetTaxCategoryIDFromGUIDTaxCategory(Session As Session, GUIDTaxCategory As String) As String
            Return Session.Company.GetTaxCategoryIDFromGUIDTaxCategory(GUIDTaxCategory)
        End Function

        ''' <summary>
        ''' Unlike the reverse lookup, an unknown ID raises a warning exception rather than
        ''' returning an empty value.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function GetGUIDTaxCategoryFromTaxCategoryID(Session As Session, TaxCategoryID As String) As String
            Dim GUIDTaxCategory As Guid? = Session.Company.GetGUIDTaxCategoryFromTaxCategoryID(TaxCategoryID)
            If Not GUIDTaxCategory.HasValue Then Throw New ACCTivateWarningException("Unknown tax category id '" & TaxCategoryID & "'")
            Return ToStringGuid(GUIDTaxCategory)
        End Function

        ''' <summary>
        ''' Only the first non-empty key among GUID, TaxCategoryID and ListID is used, in that
        ''' order. Keyed lookups force IncludeInactive to True so that inactive categories are still
        ''' found by key. With no key, every category is listed, filtered by IncludeInactive and
        ''' ordered by TaxCatID.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function GetTaxCategory(Session As Session, IncludeInactive As Boolean, GUID As String, TaxCategoryID As String, ListID As String) As Recordset

            If GUID <> vbNullString Then
                Return GetCodeList(Session, "tbTaxCategory", True, "Status", "*", "TaxCatID",
                    TypeID.idGUID, TaxCategoryPK, GUID)
            ElseIf TaxCategoryID <> vbNullString Then
                ' Text IDs are matched on TaxCatID with a parameter size of 31 characters.
                Return GetCodeList(Session, "tbTaxCategory", True, "Status", "*", "TaxCatID",
                     TypeID.idText, "TaxCatID", TaxCategoryID, 31)
            ElseIf ListID <> vbNullString Then
                Return GetCodeList(Session, "tbTaxCategory", True, "Status", "*", "TaxCatID",
                    TypeID.idListID, "TaxCatListID", ListID)
            Else
                Return GetCodeList(Session, "tbTaxCategory", IncludeInactive, , , "TaxCatID")
            End If
        End Function

        ''' <summary>
        ''' The same precedence as GetTaxCategory: GUID first, then ListID, then the whole list
        ''' ordered by TaxID. Inactive rows are skipped by default only for the unkeyed list.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function GetTaxID(Session As Session, Optional IncludeInactive As Boolean = False, Optional GUID As String = "", Optional ListID As String = "") As Recordset
            If GUID <> vbNullString Then
                Return GetCodeList(Session, "tbTaxID", True, , , "TaxID", TypeID.idGUID, "GUIDTaxID", GUID)
            ElseIf ListID <> vbNullString Then
                Return GetCodeList(Session, "tbTaxID", True, , , "TaxID", TypeID.idListID, "TaxItemListID", ListID)
            Else
                Return GetCodeList(Session, "tbTaxID", IncludeInactive, , , "TaxID")
            End If
        End Function

        ''' <summary>
        ''' Splits one CSV line on commas outside double quotes, and inside quotes turns "" into a
        ''' single quote. Example: a,"b,""c""",d gives a | b,"c" | d. An empty line yields one empty
        ''' field, a trailing comma yields a trailing empty field, and an unterminated quote throws
        ''' only after the whole line has been scanned.
        ''' </summary>
        Public Shared Function SplitCSV(CsvLine As String) As String()
            Dim I As Integer
            Dim Ch As Char
            Dim c As Char()
            Dim n As Integer
            Dim arr As New ArrayList
            Dim inquotes As Boolean
            Dim tmplen As Integer
            Dim length As Integer

            ' c holds the characters of the field being built and tmplen is its length; no field
            ' can be longer than the line, so the buffer never overflows.
            length = Len(CsvLine)

            ' Preset variable to speed up read and write operations.
            ReDim c(length)

            ' Iterate through every character in the line.
            For I = 0 To length - 1
                Ch = CsvLine.Chars(I)
                If Ch = """" Then
                    ' If this is a double quote and we already have one, then 
                    ' append this double quote to C and clear the flag; otherwise
                    ' set the flag and continue.
                    If Not inquotes Then
                        inquotes = True
                    Else
                        If I + 1 >= length Then
                            inquotes = False
                        Else
                            If CsvLine.Chars(I + 1) = """" Then
                                c(tmplen) = """"c
                                tmplen += 1
                                ' Advancing the loop counter here skips the second quote of the
                                ' pair so it is not read as a closing quote.
                                I += 1
                            Else
                                inquotes = False
                            End If
                        End If
                    End If
                ElseIf Ch = "," And Not inquotes Then
                    ' If this is a comma and the comma is not inside a quote then
                    ' dump when we have so far to the arraylist.
                    arr.Add(New String(c, 0, tmplen))
                    ' Resetting tmplen reuses the same buffer for the next field.
                    tmplen = 0
                Else
                    ' Otherwise, append the letter to c
                    c(tmplen) = CChar(Ch)
                    tmplen += 1
                End If
            Next I

            ' Trailing values after the final comma.
            arr.Add(New String(c, 0, tmplen))
            If inquotes Then
                Throw New Exception("Invalid input format: unmatched double quote")
            End If

            ' Return any split values in an array
            SplitCSV = CType(arr.ToArray(GetType(String)), String())
        End Function
        ''' <summary>
        ''' Joins the values with commas and quotes them as JoinDataRow does, without trimming, so
        ''' SplitCSV can read the output back.
        ''' </summary>
        Public Shared Function JoinCSV(ParamArray Values As String()) As String
            Return Common.JoinDataRow(Values, ",", """", False)
        End Function
        ''' <summary>
        ''' The array is sized to the column count so that field positions follow column order.
        ''' </summary>
        Public Shared Function JoinCSV(Row As DataRow) As String
            Dim Values((Row.Table.Columns.Count - 1)) As String

            ' Each cell goes through IfNull first, as in the DataRowView overload, so a DBNull
            ' cell becomes an empty field.
            For I = 0 To (Row.Table.Columns.Count - 1)
                Values(I) = CStr(IfNull(Row.Item(I), "", Nothing))
            Next

            Return JoinDataRow(Values, ",", """", False)
        End Function
        ''' <summary>
        ''' The same as the DataRow overload, but reads cells through the view's indexer.
        ''' </summary>
        Public Shared Function JoinCSV(Row As DataRowView) As String
            Dim RowValues((Row.Row.Table.Columns.Count - 1)) As String
            For J = 0 To (Row.Row.Table.Columns.Count - 1)
                RowValues(J) = CStr(IfNull(Row.Item(J), "", Nothing))
            Next
            Return JoinDataRow(RowValues, ",", """", False)
        End Function
        ''' <summary>
        ''' A value is wrapped in TextQualifier only when it contains the delimiter or the
        ''' qualifier, and inner qualifiers are doubled. Example: say "hi" becomes "say ""hi"""
        ''' while plain text stays bare. A Nothing value adds an empty field, because VB's InStr
        ''' returns 0 for it and appending Nothing adds no text.
        ''' </summary>
        Public Shared Function JoinDataRow(Values As String(), Delimiter As String, TextQualifier As String, TrimValues As Boolean) As String
            Dim sb As New Text.StringBuilder()
            Dim sVal As String
            Dim I As Integer

            Dim sEscapedTextQualifier As String = TextQualifier & TextQualifier

            For I = 0 To UBound(Values)
                If TrimValues Then sVal = Trim(Values(I)) Else sVal = Values(I)
                If I <> 0 Then sb.Append(Delimiter)
                If InStr(1, sVal, Delimiter) <> 0 Or InStr(1, sVal, TextQualifier) <> 0 Then
                    sb.Append(TextQualifier)
                    sb.Append(Replace(sVal, TextQualifier, sEscapedTextQualifier))
                    sb.Append(TextQualifier)
                Else
                    sb.Append(sVal)
                End If
            Next I
            Return sb.ToString
        End Function
        ''' <summary>
        ''' Copies one row into a table and recreates its row state, with both original and current
        ''' versions where the state has them. AcceptChanges must run after the original values are
        ''' set and before the current ones, or the copy would lose its original version or show the
        ''' wrong state.
        ''' </summary>
        Private Shared Sub DataRowClone(SourceRow As DataRow, DestinationTable As DataTable)
            Dim DT As DataTable = SourceRow.Table
            Dim DRX As DataRow

            Select Case SourceRow.RowState
                Case DataRowState.Added
                    DRX = DestinationTable.NewRow
                    For I As Integer = 0 To DT.Columns.Count - 1
                        DRX(I) = SourceRow(I)
                    Next
                    DestinationTable.Rows.Add(DRX)
                ' The copy is added, committed so the original values become its base, and then
                ' deleted, leaving it Deleted with those original values.
                Case DataRowState.Deleted
                    DRX = DestinationTable.NewRow
                    For I As Integer = 0 To DT.Columns.Count - 1
                        DRX(I) = SourceRow(I, DataRowVersion.Original)
                    Next
                    DestinationTable.Rows.Add(DRX)
                    DRX.AcceptChanges()
                    DRX.Delete()
                ' After the commit, writing the current values marks the copy Modified, with the
                ' source's original values kept as its Original version.
                Case DataRowState.Modified
                    DRX = DestinationTable.NewRow
                    For I As Integer = 0 To DT.Columns.Count - 1
                        DRX(I) = SourceRow(I, DataRowVersion.Original)
                    Next
                    DestinationTable.Rows.Add(DRX)
                    DRX.AcceptChanges()
                    For I As Integer = 0 To DT.Columns.Count - 1
                        DRX(I) = SourceRow(I)
                    Next
                ' Committing right after the add turns the copy from Added into Unchanged.
                Case DataRowState.Unchanged
                    DRX = DestinationTable.NewRow
                    For I As Integer = 0 To DT.Columns.Count - 1
                        DRX(I) = SourceRow(I)
                    Next
                    DestinationTable.Rows.Add(DRX)
                    DRX.AcceptChanges()
            End Select
        End Sub
        ''' <summary>
        ''' Only column names and data types are copied, so keys, constraints, defaults and
        ''' expressions of the source table are absent from the clone; rows keep their Added,
        ''' Modified, Deleted or Unchanged state through DataRowClone.
        ''' </summary>
        Public Shared Function DataTableClone(SourceTable As DataTable) As DataTable
            Dim ClonedTable As New DataTable(SourceTable.TableName)
            For Each Column As DataColumn In SourceTable.Columns
                ClonedTable.Columns.Add(Column.ColumnName, Column.DataType)
            Next
            For Each SR As DataRow In SourceTable.Rows
                DataRowClone(SR, ClonedTable)
            Next
            Return ClonedTable
        End Function
        ''' <summary>
        ''' Trims any leading and trailing braces, so "{x}" and "x" both give "x".
        ''' </summary>
        Private Shared Function RemoveBraces(GUID As String) As String
            Return GUID.Trim("{"c, "}"c)
        End Function
        ''' <summary>
        ''' The company GUID, with or without braces and dashes, must reduce to exactly 32 hex
        ''' digits or an exception is thrown. Each pair of digits is parsed as one byte and XORed
        ''' with the matching entry of XORKeys to fill the 16-byte output. For example, a leading
        ''' pair "0A" yields 10 before the XOR. Non-hex digits make Byte.Parse throw.
        ''' </summary>
        Public Shared Sub ComputeCCNumKey(GUIDCompany As String, ByRef CCNumKey As Byte())
            ' Placeholder key bytes; supply the real key.
            Dim XORKeys As Byte() = {
                &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0
            }
            Dim DIGits As String
            Dim I As Integer

            ' The caller's array reference is replaced by a new 16-byte array, whatever it held
            ' before.
            ReDim CCNumKey(0 To 15)
            DIGits = Replace(RemoveBraces(GUIDCompany), "-", "")
            If Len(DIGits) <> 32 Then Throw New ACCTivateException("Invalid GUIDCompany format")
            For I = 0 To 15
                CCNumKey(I) = CByte(Byte.Parse(Mid$(DIGits, 1 + I * 2, 2), Globalization.NumberStyles.HexNumber) Xor XORKeys(I))
            Next
        End Sub
        ''' <summary>
        ''' Calls the framework's non-public InternalPreserveStackTrace on the exception through
        ''' reflection so that its current stack trace is kept when it is thrown again.
        ''' </summary>
        Public Shared Sub PreserveStackTrace(E As Exception)
            Dim PST As MethodInfo
            PST = GetType(Exception).GetMethod("InternalPreserveStackTrace",
                BindingFlags.Instance Or BindingFlags.NonPublic)
            PST.Invoke(E, CType(Nothing, Object()))
        End Sub


        ''' <summary>
        ''' Looks the name up with GetMember and uses the first match only. A field is read
        ''' directly, a property only if it has a getter, and any other kind of member, or no match,
        ''' raises the unknown-property exception. The Session and Log arguments are not read.
        ''' </summary>
        Public Shared Function GetProperty(Session As Session, Log As Log, Obj As Object, PropertyName As String) As Object
            Dim Members() As Reflection.MemberInfo
            Dim FieldInfo As Reflection.FieldInfo = Nothing
            Dim PropertyInfo As Reflection.PropertyInfo = Nothing
            Dim FieldType As Type = Nothing
            ' First try as a field
            Members = Obj.GetType.GetMember(PropertyName)
            If Members IsNot Nothing AndAlso UBound(Members) >= 0 Then
                If Members(0).MemberType = MemberTypes.Field Then
                    FieldInfo = DirectCast(Members(0), Reflection.FieldInfo)
                    FieldType = FieldInfo.FieldType
                ElseIf Members(0).MemberType = MemberTypes.Property Then
                    PropertyInfo = DirectCast(Members(0), Reflection.PropertyInfo)
                    FieldType = PropertyInfo.PropertyType
                    If PropertyInfo IsNot Nothing AndAlso PropertyInfo.GetGetMethod Is Nothing Then
                        Throw New ACCTivateException("Cannot read property " & PropertyName & If(Obj IsNot Nothing, " on object of type " & Obj.GetType.Name, ""))
                    End If
                End If
            End If

            If PropertyInfo Is Nothing AndAlso FieldInfo Is Nothing Then
                Throw New ACCTivateException("Unknown property " & PropertyName & If(Obj IsNot Nothing, " on object of type " & Obj.GetType.Name, ""))
            End If

            If PropertyInfo IsNot Nothing Then
                Return PropertyInfo.GetValue(Obj, Nothing)
            ElseIf FieldInfo IsNot Nothing Then
                Return FieldInfo.GetValue(Obj)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Only properties reached by Type.GetProperty with default binding are considered, so
        ''' fields are not written. Lookup failures, missing setters and exceptions from the setter
        ''' are all rethrown as ACCTivateException, with quoted property and type names in the
        ''' message.
        ''' </summary>
        Public Shared Sub SetProperty(Obj As Object, PropertyName As String, Value As Object)
            Dim PropertyInfo As Reflection.PropertyInfo = Obj.GetType.GetProperty(PropertyName)
            Dim s As String = " property " & PropertyName.QuotedText & If(Obj IsNot Nothing, " on object of type " & (Obj.GetType.Name).QuotedText, "") & " in [Common].[SetProperty]"
            If PropertyInfo Is Nothing Then
                Throw New ACCTivateException("Unknown" & s)
            End If

            If PropertyInfo.GetSetMethod Is Nothing Then
                Throw New ACCTivateException("Cannot write value of" & s)
            End If

            ' Assign the new value to the field
            Try
                PropertyInfo.SetValue(Obj, Value)
            Catch E As Exception
                Throw New ACCTivateException("An " & E.Message.QuotedText & " error occurred while setting" & s)
            End Try
        End Sub

        ''' <summary>
        ''' Shared members cannot implement interface members, so this instance method exposes the
        ''' shared SetProperty to the ICommon implementation below.
        ''' </summary>
        Public Sub SetProperty_ComInterop(Obj As Object, PropertyName As String, Value As Object)
            Common.SetProperty(Obj, PropertyName, Value)
        End Sub
        Private Sub ICommon_SetProperty(Obj As Object, PropertyName As String, Value As Object) Implements ACCTivateApp.ACCTivateAppInterfaces.ICommon.SetProperty
            Me.SetProperty_ComInterop(Obj, PropertyName, Value)
        End Sub


        ''' <summary>
        ''' Takes the Session and Log from the business object itself, and always writes.
        ''' </summary>
        Public Shared Sub SetProperty(Obj As ACCTivateApp.ACCTivate.Documents.IBusinessLogicObject, PropertyName As String, Value As Object, Column As DataColumn, Converter As ACCTivateApp.ACCTivate.DataExchange.IConvert)
            SetProperty(Converter, Obj.Session, Obj.Log, Obj, PropertyName, Value, True, Column)
        End Sub


        ''' <summary>
        ''' Without a column, no target type is passed, so one is inferred from the member, and the
        ''' length limit is Long.MaxValue. With a column, its DataType, AllowDBNull and MaxLength
        ''' steer the conversion.
        ''' </summary>
        Public Shared Sub SetProperty(Converter As DataExchange.IConvert, Session As Session, Log As Log, Obj As Object, PropertyName As String, Value As Object, WriteValue As Boolean, Column As DataColumn)
            If Column Is Nothing Then
                SetProperty(Converter, Session, Log, Obj, PropertyName, Value, WriteValue, Nothing, False, Long.MaxValue)
            Else
                SetProperty(Converter, Session, Log, Obj, PropertyName, Value, WriteValue, Column.DataType, Column.AllowDBNull, Column.MaxLength)
            End If
        End Sub

        ''' <summary>
        ''' Memoises member lookups per type and name in a static dictionary shared by every call. A
        ''' missing member is cached as Nothing, so repeated misses skip reflection and still
        ''' produce Nothing.
        ''' </summary>
        Private Shared Function GetMember(ObjType As Type, PropertyName As String) As Reflection.MemberInfo
            Static s_dictMembers As New Dictionary(Of Type, Dictionary(Of String, MemberInfo))

            If Not s_dictMembers.ContainsKey(ObjType) Then s_dictMembers.Add(ObjType, New Dictionary(Of String, MemberInfo))
            Dim dictMembers As Dictionary(Of String, MemberInfo) = s_dictMembers(ObjType)

            If dictMembers.ContainsKey(PropertyName) Then Return dictMembers(PropertyName)
            Dim Members() As Reflection.MemberInfo = ObjType.GetMember(PropertyName)
            Dim Member = If(Members Is Nothing OrElse UBound(Members) < 0, Nothing, Members(0))
            dictMembers.Add(PropertyName, Member)
            Return Member
        End Function
        ''' <summary>
        ''' Finds a writable field or property, converts Value to a target type, and assigns it.
        ''' With WriteValue False the conversion, logging and null check still run, but nothing is
        ''' assigned. Assignment errors are logged, not thrown.
        ''' </summary>
        Public Shared Sub SetProperty(Converter As DataExchange.IConvert, Session As Session, Log As Log, Obj As Object, PropertyName As String, Value As Object,
                                      Optional WriteValue As Boolean = True, Optional FieldType As Type = Nothing, Optional Nullable As Boolean = False,
                                      Optional MaxLength As Long = Long.MaxValue)
            Dim Member As MemberInfo
            Dim FieldInfo As Reflection.FieldInfo = Nothing
            Dim PropertyInfo As Reflection.PropertyInfo = Nothing
            Dim ObjectType As Type = Nothing
            ' First try as a field
            Member = GetMember(Obj.GetType, PropertyName)
            If Member IsNot Nothing Then
                If Member.MemberType = MemberTypes.Field Then
                    FieldInfo = DirectCast(Member, Reflection.FieldInfo)
                    ObjectType = FieldInfo.FieldType
                    ' Init-only (ReadOnly) fields are rejected just as properties without setters
                    ' are.
                    If FieldInfo.IsInitOnly Then
                        Throw New ACCTivateException("Cannot write value to property " & PropertyName)
                    End If
                ElseIf Member.MemberType = MemberTypes.Property Then
                    PropertyInfo = DirectCast(Member, Reflection.PropertyInfo)
                    ObjectType = PropertyInfo.PropertyType
                    If PropertyInfo IsNot Nothing AndAlso PropertyInfo.GetSetMethod Is Nothing Then
                        Throw New ACCTivateException("Cannot write value to property " & PropertyName)
                    End If
                End If
            End If

            If PropertyInfo Is Nothing AndAlso FieldInfo Is Nothing Then
                Throw New ACCTivateException("Unknown property " & PropertyName & If(Obj IsNot Nothing, " on object of type " & Obj.GetType.Name, ""))
            End If

            ' With no type given, the target is inferred from the member. Integer? converts to
            ' Integer and allows null, String allows null, and Integer gives Integer and disallows
            ' null. A member of type Object keeps the default of String and allows null.
            If FieldType Is Nothing Then
                FieldType = GetType(String)
                Nullable = True
                If ObjectType.IsGenericType AndAlso ObjectType.GetGenericTypeDefinition Is GetType(Global.System.Nullable(Of )) Then
                    FieldType = ObjectType.GetGenericArguments()(0)
                    Nullable = True
                ElseIf ObjectType Is GetType(String) Then
                    FieldType = ObjectType
                    Nullable = True
                ElseIf Not (ObjectType Is GetType(Object)) Then
                    FieldType = ObjectType
                    Nullable = False
                ElseIf ObjectType.IsPrimitive Then
                    FieldType = ObjectType
                    Nullable = False
                End If
            End If

            Dim Result As Object = Nothing
            ' Convert the passed value to the type of this object field property.
            Using Log.Context.OpenColumnSection(Obj.GetType.Name, PropertyName)
                Utilities.CoerceVariable(Converter, Log, Result, FieldType, Nullable, MaxLength, Value, True, True, "")
                ' DBNull is turned into Nothing unless the member is typed Object, which can hold
                ' DBNull itself.
                If Result Is DBNull.Value AndAlso ObjectType IsNot GetType(Object) Then Result = Nothing
                ' A String member never receives Nothing: null becomes "", and a Guid result is
                ' turned into text through DBGUIDToString.
                If ObjectType Is GetType(String) Then
                    If Result Is Nothing Then
                        Result = ""
                    ElseIf TypeOf Result Is Guid Then
                        Result = DBGUIDToString(Result)
                    End If
                End If

                ' For a non-nullable target, a null result is logged as an error note and the
                ' member keeps its previous value.
                If Not Nullable AndAlso (Result Is Nothing OrElse IsDBNull(Result)) Then
                    'Cannot set to null
                    Log.LogNote("Cannot set to null", Log.EntryType.ErrorNote, False, Nothing, False)
                    Exit Sub
                End If

                ' Assign the new value to the field.
                Try
                    If WriteValue Then
                        If PropertyInfo IsNot Nothing Then
                            PropertyInfo.SetValue(Obj, Result, Nothing)
                        ElseIf FieldInfo IsNot Nothing Then
                            FieldInfo.SetValue(Obj, Result)
                        End If
                    End If
                Catch ex As Exception
                    Log.LogException(ex)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' Reads a public property only, with no field fallback and no member cache; a missing
        ''' property or one without a getter throws, naming the property and the object's type.
        ''' </summary>
        Public Shared Function GetProperty(Obj As Object, PropertyName As String) As Object
            Dim PropertyInfo As Reflection.PropertyInfo = Obj.GetType.GetProperty(PropertyName)

            If PropertyInfo Is Nothing Then
                Throw New ACCTivateException("Unknown property " & PropertyName & If(Obj IsNot Nothing, " on object of type " & Obj.GetType.Name, ""))
            ElseIf PropertyInfo.GetGetMethod Is Nothing Then
                Throw New ACCTivateException("Cannot read value of property " & PropertyName & If(Obj IsNot Nothing, " on object of type " & Obj.GetType.Name, ""))
            End If
            Return PropertyInfo.GetValue(Obj, Nothing)
        End Function

        ''' <summary>
        ''' Instance forwarder so the ICommon implementation below can reach the shared GetProperty.
        ''' </summary>
        Public Function GetProperty_ComInterop(Obj As Object, PropertyName As String) As Object
            Return GetProperty(Obj, PropertyName)
        End Function

        Private Function ACCTivateApp_ACCTivateAppInterfaces_ICommon_GetProperty(Obj As Object, PropertyName As String) As Object Implements ACCTivateApp.ACCTivateAppInterfaces.ICommon.GetProperty
            Return GetProperty_ComInterop(Obj, PropertyName)
        End Function


        ''' <summary>
        ''' Evaluates with Nothing as the second argument; any text that Expression.Evaluate puts
        ''' into Message is returned through the ByRef parameter.
        ''' </summary>
        Public Function EvaluateExpression(ExpressionString As String, ByRef Message As String) As Object Implements ACCTivateAppInterfaces.ICommon.EvaluateExpression
            Return Expression.Evaluate(ExpressionString, Nothing, Message)
        End Function

        ''' <summary>
        ''' An exception that already is a ComInteropException is returned unchanged rather than
        ''' wrapped a second time.
        ''' </summary>
        Public Shared Function GetExceptionInfo(Ex As Exception) As ComInteropException
            If TypeOf Ex Is ComInteropException Then Return DirectCast(Ex, ComInteropException)
            Return New ComInteropException(Ex)
        End Function

        ''' <summary>
        ''' CType throws InvalidCastException when the object passed in is not an Exception.
        ''' </summary>
        Private Function GetExceptionInfo_Interface(Ex As Object) As ACCTivateAppInterfaces.IException Implements ACCTivateApp.ACCTivateAppInterfaces.ICommon.GetExceptionInfo
            Return GetExceptionInfo(CType(Ex, Exception))
        End Function

        ''' <summary>
        ''' Instance forwarders that expose GetLastMethodCall through ICommon.
        ''' </summary>
        Public Function GetLastMethodCall_ComInterop(Ex As Exception) As String
            Return GetLastMethodCall(Ex)
        End Function

        Private Function ICommon_GetLastMethodCall(Ex As Exception) As String Implements ICommon.GetLastMethodCall
            Return GetLastMethodCall_ComInterop(Ex)
        End Function

        ''' <summary>
        ''' Returns Class.Method for the first stack frame whose text contains "ACCTivateApp"; stack
        ''' traces list the innermost frame first. Example: "at
        ''' ACCTivateApp.ACCTivate.Common.SetProperty(Object o)" gives "Common.SetProperty". With no
        ''' matching frame the result is "".
        ''' </summary>
        Public Function GetLastMethodCall(Ex As Exception) As String
            ' Exceptions raised during further types of log messages may not contain stack traces
            If Ex.StackTrace = Nothing Then Return Ex.Message
            Dim StackTraceLine() As String = Ex.StackTrace.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            For I As Integer = 0 To UBound(StackTraceLine)
                If StackTraceLine(I).Contains("ACCTivateApp") Then
                    ' Drop the parameter list if one is included.
                    Dim LineFromStackTrace As String = StackTraceLine(I).Split("("c)(0)
                    ' Remove all but the Class.Method name
                    Dim s() As String = Split(LineFromStackTrace, ".")
                    If UBound(s) >= 1 Then
                        Return s(UBound(s) - 1) & "." & s(UBound(s))
                    Else
                        Return s(UBound(s))
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' For a ComInteropException, its FullTypeName property is used instead of the runtime type
        ''' of the object.
        ''' </summary>
        Public Function GetTypeFullName(o As Object) As String
            If TypeOf o Is ComInteropException Then Return CType(o, ComInteropException).FullTypeName
            Return o.GetType.FullName
        End Function

        ''' <summary>
        ''' Copies the keys into a new list, so the caller can change the Hashtable while it walks
        ''' the result; the order is the Hashtable's enumeration order.
        ''' </summary>
        Public Function GetKeys(Table As Hashtable) As ArrayList
            Dim Result As New ArrayList
            For Each Key As Object In Table.Keys
                Result.Add(Key)
            Next Key
            Return Result
        End Function

        Public Shared Function ReadAllBytes(Stream As IO.Stream) As Byte()
            ' The stream is rewound before and after, so the whole content is read from any
            ' position and the caller gets the stream back at its start. CInt limits the size to
            ' Int32.MaxValue bytes, and an empty stream gives an empty array. A stream without a
            ' length (an error response's under Mono) is read to its end.
            If Not Stream.CanSeek Then
                Using Buffer As New IO.MemoryStream
                    Stream.CopyTo(Buffer)
                    Return Buffer.ToArray()
                End Using
            End If
            If Stream.CanSeek Then Stream.Seek(0, IO.SeekOrigin.Begin)
            ' The array's upper bound is Length - 1, so a zero-length stream gives an empty array.
            Dim Result(CInt(Stream.Length - 1)) As Byte
            Dim Offset As Integer = 0
            ' Read may return fewer bytes than requested, so reading repeats until the array is
            ' full; a Read returning 0 stops early and leaves the remaining bytes zero.
            Do While Offset < Result.Length
                Dim Count As Integer = Stream.Read(Result, Offset, Result.Length - Offset)
                If Count = 0 Then Exit Do
                Offset += Count
            Loop
            If Stream.CanSeek Then Stream.Seek(0, IO.SeekOrigin.Begin)
            Return Result
        End Function

        ''' <summary>
        ''' Every argument is ignored; the result is always an empty string, and GLCompanyID is left
        ''' as it was passed.
        ''' </summary>
        Public Function GetCYMAGLPath(CompanyID As String, VelvatraPath As String, _
                                    VELVATRADataPath As String, ByRef GLCompanyID As String) As String
            'just so it wont break. used to be called after transfer, for creating A/R,A/P reports.

            Return ""

        End Function
    End Class
End Namespace
