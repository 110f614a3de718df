' Turns one DataRow into a single SQL command that deletes, inserts or updates it. Generate picks
' the statement from the row's deleted and in-database flags. For an insert or update it creates a
' builder and feeds it every column in table order through the typed Add methods, and
' CreateCommand then assembles the text. Each builder owns one SqlCommand plus StringBuilders that
' grow across the Add calls, so a builder serves one row and CreateCommand must come last. Numeric
' values are written into the SQL text as invariant-culture literals, while the other types travel
' as @ColumnName parameters.
Imports System.Text

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Base of the statement builders; its Add methods and CreateCommand do nothing, so a bare instance
''' yields no command.
''' </summary>
Public MustInherit Class SQLModifyGenerator

	Public Overridable Sub AddStringParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
	End Sub

	Public Overridable Sub AddGUIDParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
	End Sub

	Public Overridable Sub AddNumericParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
	End Sub

	Public Overridable Sub AddBooleanParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
	End Sub

	Public Overridable Sub AddDateParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
	End Sub

	Public Overridable Sub AddDateTimeParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
	End Sub

	Public Overridable Sub AddTimeParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
	End Sub

	Public Overridable Sub AddBLOBParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
	End Sub

	Public Overridable Function CreateCommand(TableName As String) As SqlClient.SqlCommand
		Return Nothing
	End Function

	''' <summary>
	''' Unwraps the TableRow and forwards to the DataRow overload, with AcceptChanges defaulting to
	''' False.
	''' </summary>
	Public Shared Function Generate(Row As TableRow, TableName As String, PrimaryKeyWhereClause As String, Optional AcceptChanges As Boolean = False) As Data.SqlClient.SqlCommand
		Return Generate(Row.DataRow, TableName, PrimaryKeyWhereClause, AcceptChanges)
	End Function

	''' <summary>
	''' Returns Nothing when there is nothing to write: a deleted row that is not in the database,
	''' or an insert or update in which no column counts as modified.
	''' </summary>
	Public Shared Function Generate(Row As DataRow, TableName As String, PrimaryKeyWhereClause As String, AcceptChanges As Boolean) As Data.SqlClient.SqlCommand

		Dim InDatabase As Boolean = Row.InDatabase
		Dim MarkedAsDeleted As Boolean = Row.MarkedAsDeleted

		If MarkedAsDeleted Then
			If InDatabase Then
				Dim Cmd As New Data.SqlClient.SqlCommand
				' PrimaryKeyWhereClause is appended as ready SQL text, so the caller must supply a
				' complete condition.
				Cmd.CommandText = "DELETE FROM [" & TableName & "] WHERE " & PrimaryKeyWhereClause
				' The Finally runs after the return value is fixed, so the row is accepted only
				' once the command has been built; the insert and update path below uses the same
				' pattern.
				Try
					Return Cmd
				Finally
					If AcceptChanges Then Row.AcceptChanges()
				End Try
			Else
				Return Nothing
			End If
		Else
			Dim Generator As SQLModifyGenerator
			If InDatabase Then
				Generator = New SQLUpdateGenerator(PrimaryKeyWhereClause)
			Else
				Generator = New SQLInsertGenerator
			End If
			' Columns are visited in table order and each builder appends in call order, so the
			' SQL column list follows the DataTable's column order.
			For Each c As DataColumn In Row.Table.Columns
				' Columns tagged with the NotInDatabase extended property are skipped entirely and
				' get neither SQL text nor a parameter.
				If Not c.ExtendedProperties.ContainsKey("NotInDatabase") Then
					' AndAlso binds tighter than OrElse, so a column counts when the row is new
					' and its value is not DBNull, or when Row.Modified reports it. Example: on a
					' new row, a DBNull column is left out of the INSERT unless Row.Modified is
					' true for it.
					Dim ParameterModified As Boolean = Not InDatabase AndAlso Not IsDBNull(Row(c)) OrElse Row.Modified(c)
					' Dispatch is by exact column type, and columns of any type not listed here,
					' such as Long or Single, reach no Add method and are omitted. Date is
					' DateTime in Visual Basic, so AddDateParameter covers DateTime columns, and
					' AddTimeParameter and AddDateTimeParameter are not called from here.
					If c.DataType Is GetType(Guid) Then
						Generator.AddGUIDParameter(ParameterModified, c.ColumnName, Row(c))
					ElseIf c.DataType Is GetType(Integer) Or c.DataType Is GetType(Short) Or c.DataType Is GetType(Decimal) Or c.DataType Is GetType(Double) Then
						Generator.AddNumericParameter(ParameterModified, c.ColumnName, Row(c))
					ElseIf c.DataType Is GetType(Date) Then
						Generator.AddDateParameter(ParameterModified, c.ColumnName, Row(c))
					ElseIf c.DataType Is GetType(Byte()) Then
						Generator.AddBLOBParameter(ParameterModified, c.ColumnName, Row(c))
					ElseIf c.DataType Is GetType(Boolean) Then
						Generator.AddBooleanParameter(ParameterModified, c.ColumnName, Row(c))
					ElseIf c.DataType Is GetType(String) Then
						Generator.AddStringParameter(ParameterModified, c.ColumnName, Row(c))
					End If
				End If
			Next
			' CreateCommand may return Nothing, yet AcceptChanges still runs when requested.
			Try
				Return Generator.CreateCommand(TableName)
			Finally
				If AcceptChanges Then Row.AcceptChanges()
			End Try
		End If
	End Function

	''' <summary>
	''' A Deleted row has no current version to read, so its values come from the Original version;
	''' other rows use Default.
	''' </summary>
	Public Shared Function GetDataRowValue(Row As DataRow, ColumnName As String) As Object
		If Row.RowState = DataRowState.Deleted Then
			Return Row(ColumnName, DataRowVersion.Original)
		Else
			Return Row(ColumnName, DataRowVersion.Default)
		End If
	End Function

End Class
''' <summary>
''' Builds the INSERT column list and the matching VALUES list in parallel, so positions in the two
''' lists line up.
''' </summary>
Public Class SQLInsertGenerator
	Inherits SQLModifyGenerator

	''' <summary>
	''' One command per builder; parameters accumulate on it across all Add calls.
	''' </summary>
	Private Cmd As New Data.SqlClient.SqlCommand
	Private Columns As New StringBuilder
	Private Values As New StringBuilder

	Public Overrides Sub AddStringParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			' A comma goes into both lists before every entry except the first, which keeps
			' Columns and Values aligned.
			If Columns.Length > 0 Then
				Columns.Append(", ")
				Values.Append(", ")
			End If
			Columns.Append("[" & ParameterName & "]")
			Values.Append("@" & ParameterName)
		End If
		' The parameter is added even when the column is left out of the statement, so the command
		' can carry parameters its text never references; Common.DefaultIfNull decides the value
		' passed for a missing string.
		Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.VarChar).Value = Common.DefaultIfNull(ParameterValue, "")
	End Sub

	Public Overrides Sub AddGUIDParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If Columns.Length > 0 Then
				Columns.Append(", ")
				Values.Append(", ")
			End If
			Columns.Append("[" & ParameterName & "]")
			Values.Append("@" & ParameterName)
		End If
		Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(ParameterValue)
	End Sub

	Public Overrides Sub AddNumericParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If Columns.Length > 0 Then
				Columns.Append(", ")
				Values.Append(", ")
			End If
			Columns.Append("[" & ParameterName & "]")
			' Numbers are inlined rather than parameterized, and Nothing or DBNull becomes the
			' literal null, so numeric columns never add a parameter.
			If ParameterValue Is Nothing OrElse IsDBNull(ParameterValue) Then
				Values.Append("null")
			Else
				Dim s As String
				If TypeOf ParameterValue Is Decimal Then
					' Invariant culture keeps the dot as decimal separator: Decimal 1234.5 becomes
					' the text 1234.5 even under a culture that writes 1234,5.
					s = CType(ParameterValue, Decimal).ToString(System.Globalization.CultureInfo.InvariantCulture)
				ElseIf TypeOf ParameterValue Is Double Then
					s = CType(ParameterValue, Double).ToString(System.Globalization.CultureInfo.InvariantCulture)
				ElseIf TypeOf ParameterValue Is Single Then
					s = CType(ParameterValue, Single).ToString(System.Globalization.CultureInfo.InvariantCulture)
				ElseIf TypeOf ParameterValue Is Integer Or TypeOf ParameterValue Is Long Or TypeOf ParameterValue Is Short Then
					s = CStr(ParameterValue)
				Else
					' Any other runtime type, for example a Byte, throws instead of writing text
					' of unknown form.
					Throw New ACCTivateException("Unknown numeric type: " & ParameterValue.GetType.FullName)
				End If
				Values.Append(s)
			End If
		End If
	End Sub

	Public Overrides Sub AddBooleanParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If Columns.Length > 0 Then
				Columns.Append(", ")
				Values.Append(", ")
			End If
			Columns.Append("[" & ParameterName & "]")
			Values.Append("@" & ParameterName)
		End If
		Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.Bit).Value = Common.NullIfNothing(ParameterValue)
	End Sub

	Public Overrides Sub AddDateParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		' Date columns share the DateTime path and parameter type.
		AddDateTimeParameter(ParameterModified, ParameterName, ParameterValue)
	End Sub

	Public Overrides Sub AddDateTimeParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If Columns.Length > 0 Then
				Columns.Append(", ")
				Values.Append(", ")
			End If
			Columns.Append("[" & ParameterName & "]")
			Values.Append("@" & ParameterName)
		End If
		Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.DateTime).Value = Common.NullIfNothing(ParameterValue)
	End Sub

	Public Overrides Sub AddTimeParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		AddDateTimeParameter(ParameterModified, ParameterName, ParameterValue)
	End Sub

	Public Overrides Sub AddBLOBParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If Columns.Length > 0 Then
				Columns.Append(", ")
				Values.Append(", ")
			End If
			Columns.Append("[" & ParameterName & "]")
			Values.Append("@" & ParameterName)
			' Unlike the other types, a BLOB parameter is added only when the column is part of
			' the statement.
			Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.Image).Value = Common.NullIfNothing(ParameterValue)
		End If
	End Sub

	Public Overrides Function CreateCommand(TableName As String) As Data.SqlClient.SqlCommand
		' With no included column there is nothing to insert, so Nothing is returned and the
		' parameters built so far are dropped with the builder.
		If Columns.Length > 0 Then
			Cmd.CommandText = "INSERT INTO [" & TableName & "] (" & Columns.ToString & ") VALUES (" & Values.ToString & ")"
			Return Cmd
		Else
			Return Nothing
		End If
	End Function

End Class
''' <summary>
''' Builds the SET list of an UPDATE; the WHERE text comes from the constructor and is appended
''' unchanged.
''' </summary>
Public Class SQLUpdateGenerator
	Inherits SQLModifyGenerator

	Private Cmd As New Data.SqlClient.SqlCommand
	Private ColumnValues As New StringBuilder
	Private WhereClause As String

	Public Sub New(WhereClause As String)
		Me.WhereClause = WhereClause
	End Sub

	Public Overrides Sub AddStringParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If ColumnValues.Length > 0 Then ColumnValues.Append(", ")
			ColumnValues.Append("[" & ParameterName & "] = @" & ParameterName)
		End If
		Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.VarChar).Value = Common.DefaultIfNull(ParameterValue, "")
	End Sub

	Public Overrides Sub AddGUIDParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If ColumnValues.Length > 0 Then ColumnValues.Append(", ")
			ColumnValues.Append("[" & ParameterName & "] = @" & ParameterName)
		End If
		Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(ParameterValue)
	End Sub

	Public Overrides Sub AddNumericParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If ColumnValues.Length > 0 Then ColumnValues.Append(", ")
			' Same inlining as the insert builder: a null value yields [Col] = null, with no
			' parameter.
			If ParameterValue Is Nothing OrElse IsDBNull(ParameterValue) Then
				ColumnValues.Append("[" & ParameterName & "] = null")
			Else
				Dim s As String
				If TypeOf ParameterValue Is Decimal Then
					s = CType(ParameterValue, Decimal).ToString(System.Globalization.CultureInfo.InvariantCulture)
				ElseIf TypeOf ParameterValue Is Double Then
					s = CType(ParameterValue, Double).ToString(System.Globalization.CultureInfo.InvariantCulture)
				ElseIf TypeOf ParameterValue Is Single Then
					s = CType(ParameterValue, Single).ToString(System.Globalization.CultureInfo.InvariantCulture)
				ElseIf TypeOf ParameterValue Is Integer Or TypeOf ParameterValue Is Long Or TypeOf ParameterValue Is Short Then
					s = CStr(ParameterValue)
				Else
					Throw New ACCTivateException("Unknown numeric type: " & ParameterValue.GetType.FullName)
				End If
				ColumnValues.Append("[" & ParameterName & "] = " & s)
			End If
		End If
	End Sub

	Public Overrides Sub AddBooleanParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If ColumnValues.Length > 0 Then ColumnValues.Append(", ")
			ColumnValues.Append("[" & ParameterName & "] = @" & ParameterName)
		End If
		Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.Bit).Value = Common.NullIfNothing(ParameterValue)
	End Sub

	Public Overrides Sub AddDateParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		AddDateTimeParameter(ParameterModified, ParameterName, ParameterValue)
	End Sub

	Public Overrides Sub AddDateTimeParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If ColumnValues.Length > 0 Then ColumnValues.Append(", ")
			ColumnValues.Append("[" & ParameterName & "] = @" & ParameterName)
		End If
		Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.DateTime).Value = Common.NullIfNothing(ParameterValue)
	End Sub

	Public Overrides Sub AddTimeParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		AddDateTimeParameter(ParameterModified, ParameterName, ParameterValue)
	End Sub

	Public Overrides Sub AddBLOBParameter(ParameterModified As Boolean, ParameterName As String, ParameterValue As Object)
		If ParameterModified Then
			If ColumnValues.Length > 0 Then ColumnValues.Append(", ")
			ColumnValues.Append("[" & ParameterName & "] = @" & ParameterName)
			Cmd.Parameters.Add("@" & ParameterName, Data.SqlDbType.Image).Value = Common.NullIfNothing(ParameterValue)
		End If
	End Sub

	Public Overrides Function CreateCommand(TableName As String) As Data.SqlClient.SqlCommand
		If ColumnValues.Length > 0 Then
			' Example: a modified string column A and a modified numeric column B holding 5 give
			' UPDATE [T] SET [A] = @A, [B] = 5 WHERE followed by the stored clause.
			Cmd.CommandText = "UPDATE [" & TableName & "] SET " & ColumnValues.ToString & " WHERE " & WhereClause
			Return Cmd
		Else
			Return Nothing
		End If
	End Function

End Class
End Namespace
