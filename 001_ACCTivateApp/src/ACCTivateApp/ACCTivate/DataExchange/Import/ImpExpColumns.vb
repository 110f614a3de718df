' Loads and queries the import/export column definitions for one document type. LoadDocumentType
' must run first: it reads the ImpExpDocumentColumn rows for the document into an ImpExpColumn
' list, leaving out columns that company options, license checks or product-class import flags
' exclude. The lookup, count and index methods then read only that list, so it holds the shared
' state. The private interface members pass straight to the public methods.
Namespace ACCTivateApp.ACCTivate.DataExchange.Import
Public Class ImpExpColumns
	Implements ACCTivateAppInterfaces.IImpExpColumns

	Private DocumentID As String
	''' <summary>
	''' Holds the ImpExpColumn objects kept by the last LoadDocumentType call, in ExternalName
	''' order. It stays Nothing until that call, so every lookup before it fails.
	''' </summary>
	Private Columns As ArrayList

	Private m_Session As ACCTivate.Session

	Public Sub New(ByVal Session As ACCTivate.Session)
		m_Session = Session
	End Sub

	Public ReadOnly Property Session() As ACCTivate.Session
		Get
			Return m_Session
		End Get
	End Property

	''' <summary>
	''' Reads one value from a "Key=Value;Key=Value" string, matching the key case-insensitively. In
	''' a value, "\s" stands for a semicolon and "\\" for a backslash. For example, s = "A=1;B=x\sy"
	''' with Key "b" gives "x;y". When no part matches, the result is an empty string.
	''' </summary>
	Private Function GetParam(ByVal s As String, ByVal Key As String) As String
		Dim Params As Object
		Dim I As Integer
		Dim Value As String

		Params = Split(s, ";")
		For I = 0 To UBound(Params)
			' Adding the "=" to the compared prefix stops a key such as "A" from matching a part
			' that starts with "AB=".
			If StrComp(Left$(Params(I), Len(Key) + 1), Key & "=", CompareMethod.Text) = 0 Then
				Value = Mid$(Params(I), Len(Key) + 2)
				Value = Replace(Value, "\s", ";")
				Value = Replace(Value, "\\", "\")
				Return Value
			End If
		Next
		Return ""
	End Function

	Public Sub LoadDocumentType(ByVal NewDocumentID As String)
		Dim SQL As String
		Dim RS As ADODB.Recordset
		Dim Column As ImpExpColumn
		Dim HideMultiBin As Boolean
		Dim HideVariableQuantity As Boolean
		Dim HideAccountColumns As Boolean
		Dim InternalColumnsToRemove As List(Of String)
		Dim AddImpExpColumn As Boolean

		InternalColumnsToRemove = New List(Of String)

		' Starting with a new list means a second call replaces the columns from the previous
		' document instead of adding to them.
		Columns = New ArrayList
		DocumentID = NewDocumentID
		' The Location column of a product import is dropped unless the multiple-bin option is on
		' and location tracking is licensed.
		HideMultiBin = Me.Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") And Me.Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.LocationTracking)
		HideVariableQuantity = Me.Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.VariableComponents)
		HideAccountColumns = Me.Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.ProductManufacturing)

		If Common.String_IsEqual(DocumentID, "product", CompareMethod.Text) Then
			If Not HideMultiBin Then
				InternalColumnsToRemove.Add("tbINVTransactionDetail|Location")
			End If
		End If
		If Common.String_IsEqual(DocumentID, "productcomp", CompareMethod.Text) Then
			' The component VariableQuantity column is dropped only when neither the
			' variable-components license nor the manufacturing license is present.
			If Not HideVariableQuantity AndAlso Not HideAccountColumns Then
				InternalColumnsToRemove.Add("tbProductComponent|VariableQuantity")
			End If
		End If
		' Each product-class account column, and the class column, is dropped when the matching
		' flag on ImportProductClass.Fields is false.
		If Common.String_IsEqual(DocumentID, "productclass", CompareMethod.Text) Then
			Dim ImportColumns As ImportProductClass.Fields
			ImportColumns = New ImportProductClass.Fields(Me.Session)
			If Not ImportColumns.ImportSales Then
				InternalColumnsToRemove.Add("tbProductClass|GUIDSalesAccount")
			End If
			If Not ImportColumns.ImportReturns Then
				InternalColumnsToRemove.Add("tbProductClass|GUIDReturnsAccount")
			End If
			If Not ImportColumns.ImportTradeDiscount Then
				InternalColumnsToRemove.Add("tbProductClass|GUIDTradeDiscountAccount")
			End If
			If Not ImportColumns.ImportCGS Then
				InternalColumnsToRemove.Add("tbProductClass|GUIDCGSAccount")
			End If
			If Not ImportColumns.ImportCGSAdj Then
				InternalColumnsToRemove.Add("tbProductClass|GUIDCGSAdjAccount")
			End If
			If Not ImportColumns.ImportClass Then
				InternalColumnsToRemove.Add("tbProductClass|GUIDClass")
			End If
		End If

		'get information about the base document
		SQL = "Select * From ImpExpDocumentColumn Where DocumentID='" & Replace(NewDocumentID, "'", "''") & "' Order By ExternalName"
		' Prefixing each text field with "" turns a database null into an empty string.
		RS = Me.Session.Connections.ReturnRS(SQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
		Try
			Do While Not RS.EOF
				Column = New ImpExpColumn(Me)
				Column.SubdocumentID = "" & RS.Fields("SubdocumentID").Value
				Column.DataType = "" & RS.Fields("DataType").Value
				Column.DefaultValue = "" & RS.Fields("DefaultValue").Value
				Column.Description = "" & RS.Fields("Description").Value
				Column.DisplayName = "" & RS.Fields("ExternalName").Value
				Column.FieldType = "" & RS.Fields("FieldType").Value
				Column.MapGUID = "" & RS.Fields("MapGUID").Value
				Column.InternalColumnName = "" & RS.Fields("InternalName").Value
				Column.InternalTableName = "" & RS.Fields("Table").Value
				' InternalName joins the table and the column as "Table|Column". This is the same
				' form as the entries in InternalColumnsToRemove and the key GetImpExpColumn
				' expects.
				Column.InternalName = "" & RS.Fields("Table").Value & "|" & RS.Fields("InternalName").Value
				Column.Values = "" & RS.Fields("Values").Value
				Column.ValuesAreFromSql = CBool(RS.Fields("ValuesAreFromSql").Value)
				Column.ConstrainValuesToList = CBool(RS.Fields("ConstrainValuesToList").Value)

				AddImpExpColumn = Not InternalColumnsToRemove.Contains(Column.InternalTableName & "|" & Column.InternalColumnName)
				If AddImpExpColumn Then
					Columns.Add(Column)
				End If
				RS.MoveNext()
			Loop
		Finally
			' Closing the recordset in Finally releases it even when reading a field throws
			' partway through the loop.
			RS.Close()
		End Try
	End Sub

	''' <summary>
	''' Matches on the bare column name plus the subdocument, not the table-qualified InternalName.
	''' It returns the position of the first match in the filtered, name-ordered list.
	''' </summary>
	Public Function GetInternalColumnIndex(ByVal SubdocumentID As String, ByVal InternalColumnName As String) As Integer
		Dim I As Integer
		Dim Column As ImpExpColumn

		For I = 0 To Columns.Count - 1
			Column = Columns.Item(I)
			If Column.SubdocumentID = SubdocumentID And Column.InternalColumnName = InternalColumnName Then
				Return I
			End If
		Next
	End Function

	Public Function GetInternalColumnCount() As Integer
		Return Columns.Count
	End Function

	Public Function GetInternalColumnName(ByVal Index As Integer) As String
		Dim Column As ImpExpColumn

		Column = Columns.Item(Index)
		Return Column.InternalColumnName
	End Function

	Public Function Items(ByVal Index As Integer) As ImpExpColumn
		Return Columns.Item(Index)
	End Function

	Private Function IImpExpColumns_Items(ByVal Index As Integer) As ACCTivateAppInterfaces.IImpExpColumn Implements ACCTivateAppInterfaces.IImpExpColumns.Items
		Return Items(Index)
	End Function

	''' <summary>
	''' InternalName must be given in the "Table|Column" form. The first column matching both the
	''' subdocument and that key is returned, or Nothing when none matches.
	''' </summary>
	Public Function GetImpExpColumn(ByVal SubdocumentID As String, ByVal InternalName As String) As ImpExpColumn
		Dim I As Integer
		Dim Column As ImpExpColumn

		For I = 0 To Columns.Count - 1
			Column = Columns.Item(I)
			If Column.SubdocumentID = SubdocumentID And Column.InternalName = InternalName Then
				Return Column
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Falls back to the internal name it was given when no column matches. Callers therefore
	''' always get text to show.
	''' </summary>
	Public Function GetDisplayName(ByVal SubdocumentID As String, ByVal InternalName As String) As String
		Dim Column As ImpExpColumn

		Column = GetImpExpColumn(SubdocumentID, InternalName)
		If Column Is Nothing Then
			Return InternalName
		End If
		Return Column.DisplayName
	End Function

	Private Function IImpExpColumns_GetImpExpColumn(ByVal SubdocumentID As String, ByVal InternalName As String) As ACCTivateAppInterfaces.IImpExpColumn Implements ACCTivateAppInterfaces.IImpExpColumns.GetImpExpColumn
		Return GetImpExpColumn(SubdocumentID, InternalName)
	End Function

	''' <summary>
	''' Returns True only when the column survived the filtering in LoadDocumentType for the current
	''' document.
	''' </summary>
	Public Function GetImportColumnExists(ByVal SubdocumentID As String, ByVal InternalName As String) As Boolean
		Dim Column As ImpExpColumn

		Column = GetImpExpColumn(SubdocumentID, InternalName)
		Return Column IsNot Nothing
	End Function

End Class
End Namespace
