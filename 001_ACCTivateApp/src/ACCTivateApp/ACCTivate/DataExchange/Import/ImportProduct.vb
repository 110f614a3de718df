' Imports product rows into a set of import records and describes the columns used by import and
' export. ImportProduct.ImportValues puts every record into bulk mode, sends each supplied column
' of a row through ImportDocument.ImportField, and ends bulk mode only for the tables that
' received a value. ImpExpColumn holds a column's metadata and turns its value list into
' hashtables or an ADODB recordset. The list is either a comma-separated key,value string or a SQL
' query returning Key and Value columns. When no list is set, GetRealValues supplies a built-in
' list for a few data types, and every lookup method goes through it first.
Imports ACCTivateApp.ACCTivate.Framework
Imports ACCTivateApp.ACCTivate.Framework.Import
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
    Public Class ImportProduct
        Implements ACCTivateAppInterfaces.IImportProduct

        ' Import Column Values into record

        <CLSCompliant(False)>
        Public Sub ImportValues(ByRef Errors As ArrayList, Mapping As IImportMapping, Row As Hashtable, Records As IImportRecords) Implements IImportProduct.ImportValues

            ' Collects the table prefix of each column that was actually imported, so that only
            ' those tables' records leave bulk mode at the end; it is used as a set and the
            ' Boolean value is not read.
            Dim RecordIDs As New Dictionary(Of String, Boolean)
            ' Converted from the interface to the concrete ImportMapping, which provides
            ' ValueSupplied and is what ImportField receives; an IImportMapping of another class
            ' would fail this conversion.
            Dim docMapping As ImportMapping = Mapping

            'Start bulk modes so we don't save while populating records
            For Each key In Records.GetKeys()
                ' Every record enters bulk mode before any field is set, so the field writes below
                ' are batched; the cast assumes Records is an ImportRecords.
                CType(Records, ImportRecords).Item(key).StartBulkMode()
            Next

            For Each ColumnID As String In Row.Keys
                ' Skips the preferred vendor, picture, tax-included, inventory transaction detail,
                ' alternate unit factor, new and alternate product ID and UPC columns, and any
                ' column whose first 21 characters are "tbProductPrice|Price_" (e.g.
                ' "tbProductPrice|Price_2"); none of these are imported by this loop.
                If Not ColumnID.IsIn({"tbProduct|GUIDPreferredVendor", "tbProduct|PreferredVendorID", "tbProduct|ProductPicture", "tbProductPrice|TaxIncluded", "tbINVTransactionDetail|Quantity", _
                                     "tbINVTransactionDetail|UnitCost", "tbINVTransactionDetail|Amount", "tbINVTransactionDetail|Location", "tbProductAltUnit|SalesFactor", _
                                     "tbProductAltUnit|PurchaseFactor", "tbProductAltUnit|PackageFactor", "tbProduct|NewProductID", "tbProduct|AlternateProductID", "tbProduct|UPC"}) AndAlso Left(ColumnID, 21) <> "tbProductPrice|Price_" Then
                    ' A column with no supplied value is neither imported nor counted toward
                    ' ending bulk mode for its table.
                    If docMapping.ValueSupplied(ColumnID, Row, Records) Then
                        ' The result of ImportField is handed to AddErrorObject together with the
                        ' shared Errors list, so errors accumulate across all columns of the row.
                        ImportDocument.AddErrorObject(Errors, ImportDocument.ImportField(docMapping, Records, Row(ColumnID), ColumnID, True))
                        ' Column IDs have the form Table|Column, and s(0) is the part before the
                        ' first pipe; an ID without a pipe yields the whole ID as the table.
                        Dim s() As String = Split(ColumnID, "|")
                        Dim TableID As String = s(0)
                        If Not RecordIDs.ContainsKey(TableID) Then RecordIDs.Add(TableID, True)
                    End If
                End If
            Next
            ' Bulk mode is ended only for records whose key equals a table ID that received a
            ' value, so the record keys must match the table prefixes; the other records are left
            ' in bulk mode by this method.
            For Each RecordID As Object In Records.GetKeys()
                Dim KeyID As String = RecordID
                If RecordIDs.ContainsKey(KeyID) Then CType(Records, ImportRecords).Item(KeyID).EndBulkMode()
            Next
        End Sub

    End Class

    ' Base class for import/export columns and parameters

    Public Class ImpExpColumn
        Implements ACCTivateAppInterfaces.IImpExpColumn

        ''' <summary>
        ''' Backing fields for the properties below; they are public, so callers can also set them
        ''' directly without going through the properties.
        ''' </summary>
        Public m_InternalName As String
        Public m_SubdocumentID As String
        Public m_InternalColumnName As String
        Public m_InternalTableName As String
        Public m_DefaultValue As String
        Public m_Description As String
        Public m_DisplayName As String
        Public m_DataType As String
        Public m_FieldType As String
        Public m_MapGUID As String
        ''' <summary>
        ''' Either a comma-separated list alternating key and label, or, when m_ValuesAreFromSql is
        ''' True, a SQL query whose result has columns named Key and Value.
        ''' </summary>
        Public m_Values As String
        Public m_ValuesAreFromSql As Boolean
        Public m_ConstrainValuesToList As Boolean

        ''' <summary>
        ''' Owning collection; Session is read through it, so it must be set before a SQL list is
        ''' loaded or an ItemType list is built.
        ''' </summary>
        Public m_Columns As ImpExpColumns

        ' Import/Export field type constants

        Public Const ftPrimaryKey As String = "K"
        Public Const ftRequiredField As String = "R"
        Public Const ftOptionalField As String = "O"

        ' Constructor

        Public Sub New(Columns As ImpExpColumns)
            m_Columns = Columns
        End Sub

        ' Public properties

        Public Property InternalName As String Implements IImpExpColumn.InternalName
            Get
                Return m_InternalName
            End Get
            Set(Value As String)
                m_InternalName = Value
            End Set
        End Property

        Public Property SubdocumentID As String Implements IImpExpColumn.SubdocumentID
            Get
                Return m_SubdocumentID
            End Get
            Set(Value As String)
                m_SubdocumentID = Value
            End Set
        End Property

        Public Property InternalColumnName As String Implements IImpExpColumn.InternalColumnName
            Get
                Return m_InternalColumnName
            End Get
            Set(Value As String)
                m_InternalColumnName = Value
            End Set
        End Property

        Public Property InternalTableName As String Implements IImpExpColumn.InternalTableName
            Get
                Return m_InternalTableName
            End Get
            Set(Value As String)
                m_InternalTableName = Value
            End Set
        End Property

        Public Property DefaultValue As String Implements IImpExpColumn.DefaultValue
            Get
                Return m_DefaultValue
            End Get
            Set(Value As String)
                m_DefaultValue = Value
            End Set
        End Property

        Public Property Description As String Implements IImpExpColumn.Description
            Get
                Return m_Description
            End Get
            Set(Value As String)
                m_Description = Value
            End Set
        End Property

        Public Property DisplayName As String Implements IImpExpColumn.DisplayName
            Get
                Return m_DisplayName
            End Get
            Set(Value As String)
                m_DisplayName = Value
            End Set
        End Property

        Public Property DataType As String Implements IImpExpColumn.DataType
            Get
                Return m_DataType
            End Get
            Set(Value As String)
                m_DataType = Value
            End Set
        End Property

        Public Property FieldType As String Implements IImpExpColumn.FieldType
            Get
                Return m_FieldType
            End Get
            Set(Value As String)
                m_FieldType = Value
            End Set
        End Property

        Public Property MapGUID As String Implements IImpExpColumn.MapGUID
            Get
                Return m_MapGUID
            End Get
            Set(Value As String)
                m_MapGUID = Value
            End Set
        End Property

        Public Property Values As String Implements IImpExpColumn.Values
            Get
                Return m_Values
            End Get
            Set(Value As String)
                m_Values = Value
            End Set
        End Property

        Public Property ValuesAreFromSql As Boolean Implements IImpExpColumn.ValuesAreFromSql
            Get
                Return m_ValuesAreFromSql
            End Get
            Set(Value As Boolean)
                m_ValuesAreFromSql = Value
            End Set
        End Property

        Public Property ConstrainValuesToList As Boolean Implements IImpExpColumn.ConstrainValuesToList
            Get
                Return m_ConstrainValuesToList
            End Get
            Set(Value As Boolean)
                m_ConstrainValuesToList = Value
            End Set
        End Property

        ' Public Properties

        Public Property Columns() As ImpExpColumns
            Get
                Return m_Columns
            End Get
            Set(ByVal Value As ImpExpColumns)
                m_Columns = Value
            End Set
        End Property

        ''' <summary>
        ''' Requires Columns to be set; the Session supplies the database connections and the
        ''' license check used below.
        ''' </summary>
        Public ReadOnly Property Session() As Session
            Get
                Return Columns.Session
            End Get
        End Property

        ''' <summary>
        ''' Resolves the effective list. An explicit Values string is returned as is; otherwise a
        ''' built-in list is chosen by DataType. Any other data type with no Values leaves Values_
        ''' empty, which makes every caller return Nothing.
        ''' </summary>
        Private Sub GetRealValues(ByRef Values_ As String, ByRef ValuesAreFromSql_ As Boolean)
            Values_ = Me.Values
            ValuesAreFromSql_ = Me.ValuesAreFromSql
            If Values_ = "" Then
                If DataType = "Boolean" Then
                    ' Key and label are the same word, giving the pairs Yes to Yes and No to No.
                    Values_ = "Yes,Yes,No,No"
                    ValuesAreFromSql_ = False
                ElseIf DataType = "Unit" Then
                    ' Key and Value are both the unit name, with one row per distinct unit.
                    Values_ = "SELECT DISTINCT Unit As [Key], Unit As Value From tbProductUnit"
                    ValuesAreFromSql_ = True
                ElseIf DataType = "ItemType" Then
                    ValuesAreFromSql_ = False
                    ' Each ItemType member is concatenated as its key text followed by its label.
                    Values_ = ItemType.Special & ",Non-inventoried,"
                    Values_ = Values_ & ItemType.Inventory & ",Inventoried,"
                    ' Drop-ship and special-order-only types are offered only when the DropShip
                    ' license is authorized, so the list can differ between installations.
                    If Session.Application.IsAuthorized(Framework.AcctivateLicenseID.DropShip) Then
                        Values_ = Values_ & ItemType.DropShipNoInventory & ",Drop Ship only,"
                        Values_ = Values_ & ItemType.SpecialNoInventory & ",Special Order only,"
                    End If
                    Values_ = Values_ & ItemType.Labor & ",Labor,"
                    Values_ = Values_ & ItemType.Charge & ",Other charge,"
                    ' The final pair has no trailing comma, so SplitCSV yields an even number of
                    ' items.
                    Values_ = Values_ & ItemType.Ship & ",Shipping"
                ElseIf DataType = "ListPriceType" Then
                    ' Each key pairs a cost base with % or $ (S for management cost, M for last
                    ' cost, C for average or standard cost); P is a plain price.
                    Values_ = "P,Price,"
                    Values_ = Values_ & "S%,Mgmt Cost + Percent,"
                    Values_ = Values_ & "S$,Mgmt Cost + Amount,"
                    Values_ = Values_ & "M%,Last Cost + Percent,"
                    Values_ = Values_ & "M$,Last Cost + Amount,"
                    Values_ = Values_ & "C%,Average/Standard Cost + Percent,"
                    Values_ = Values_ & "C$,Average/Standard Cost + Amount"
                    ' The string "False" converts to the Boolean False.
                    ValuesAreFromSql_ = "False"
                End If
            End If
        End Sub

        ''' <summary>
        ''' Maps lowercased key to label. SQL lists read Key and Value from each row, with Null read
        ''' as an empty string; CSV lists are read as pairs. In both cases a later key that differs
        ''' only in case overwrites an earlier one.
        ''' </summary>
        Public Function GetValuesAsDictionary() As Hashtable Implements IImpExpColumn.GetValuesAsDictionary
            Dim Values_ As String = ""
            Dim ValuesAreFromSql_ As Boolean
            Dim Result As New Hashtable

            GetRealValues(Values_, ValuesAreFromSql_)
            If Values_ <> "" Then
                If ValuesAreFromSql_ Then
                    Dim rs As ADODB.Recordset
                    ' The recordset is static, client-side and read-only, and the Finally block
                    ' closes it even if a field read throws.
                    rs = Session.Connections.ReturnRS(Values_, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
                    Try
                        Do Until rs.EOF
                            Result(LCase(Common.DefaultIfNull(rs.Fields("Key").Value, ""))) = Common.DefaultIfNull(rs.Fields("Value").Value, "")
                            rs.MoveNext()
                        Loop
                    Finally
                        rs.Close()
                    End Try
                Else
                    Dim Values() As String = Common.SplitCSV(Values_)
                    Dim i As Integer = 0
                    ' UBound is the last index, so a pair is read only while its label element
                    ' exists. With 4 items (UBound 3), i takes 0 and 2; with 5 items (UBound 4),
                    ' the unpaired last item is ignored.
                    Do While i < UBound(Values)
                        Result(LCase(Values(i))) = Values(i + 1)
                        i = i + 2
                    Loop
                End If
                Return Result
            Else
                ' Nothing, not an empty table, signals that the column has no value list.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Maps lowercased key to the key in its stored case, giving a case-insensitive lookup of
        ''' the stored spelling; labels are not read.
        ''' </summary>
        Public Function GetKeysAsDictionary() As Hashtable
            Dim Values_ As String = ""
            Dim ValuesAreFromSql_ As Boolean
            Dim Result As New Hashtable

            GetRealValues(Values_, ValuesAreFromSql_)
            If Values_ <> "" Then
                If ValuesAreFromSql_ Then
                    Dim rs As ADODB.Recordset
                    rs = Session.Connections.ReturnRS(Values_, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
                    Try
                        Do Until rs.EOF
                            Result(LCase(Common.DefaultIfNull(rs.Fields("Key").Value, ""))) = Common.DefaultIfNull(rs.Fields("Key").Value, "")
                            rs.MoveNext()
                        Loop
                    Finally
                        rs.Close()
                    End Try
                Else
                    Dim Values() As String = Common.SplitCSV(Values_)
                    Dim i As Integer = 0
                    Do While i < UBound(Values)
                        Result(LCase(Values(i))) = Values(i)
                        i = i + 2
                    Loop
                End If
                Return Result
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Maps lowercased label to its key, so a display label can be turned back into a key.
        ''' </summary>
        Public Function GetValuesAsInvertedDictionary() As Hashtable
            Dim Values_ As String = ""
            Dim ValuesAreFromSql_ As Boolean
            Dim Result As New Hashtable
            Dim Value As String

            GetRealValues(Values_, ValuesAreFromSql_)
            If Values_ <> "" Then
                If ValuesAreFromSql_ Then
                    Dim rs As ADODB.Recordset
                    Dim Key As String
                    rs = Session.Connections.ReturnRS(Values_, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
                    Try
                        Do While Not rs.EOF
                            Value = LCase(Common.DefaultIfNull(rs.Fields("Value").Value, ""))
                            Key = Common.DefaultIfNull(rs.Fields("Key").Value, "")
                            ' When two rows share a label, ignoring case, but have different keys,
                            ' the entry becomes DBNull to mark it ambiguous. For example, rows (A,
                            ' Each) and (B, each) leave "each" as DBNull, while (A, Each) twice
                            ' keeps A. Once an entry is DBNull, later rows do not change it.
                            If Result.Contains(Value) Then
                                If Not IsDBNull(Result(Value)) Then
                                    If Result(Value) <> Key Then
                                        Result(Value) = DBNull.Value
                                    End If
                                End If
                            Else
                                Result(Value) = Key
                            End If
                            rs.MoveNext()
                        Loop
                    Finally
                        rs.Close()
                    End Try
                Else
                    Dim Values() As String = Common.SplitCSV(Values_)
                    Dim i As Integer = 0
                    Do While i < UBound(Values)
                        ' This branch has no ambiguity marker: a later pair with the same label
                        ' overwrites the earlier key.
                        Result(LCase(Values(i + 1))) = Values(i)
                        i = i + 2
                    Loop
                End If
                Return Result
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns the list as a recordset with Key and Value fields, optionally with an extra row
        ''' whose Key is Null and Value is empty. The recordset is returned open and this method
        ''' does not close it.
        ''' </summary>
        <CLSCompliant(False)>
        Public Function GetValuesAsRS(Optional ByVal WithNullRow As Boolean = False) As ADODB.Recordset Implements IImpExpColumn.GetValuesAsRS
            Dim i As Integer
            Dim Values_ As String = ""
            Dim ValuesAreFromSql_ As Boolean
            Dim rs As ADODB.Recordset
            Dim Values() As String

            GetRealValues(Values_, ValuesAreFromSql_)
            If Values_ <> "" Then
                If ValuesAreFromSql_ Then
                    If WithNullRow = True Then
                        ' Wraps the list query so the Null row can be unioned in. Casting both
                        ' columns to VARCHAR(MAX) lets the union accept any column types, and
                        ' UNION also drops duplicate rows. The whole result is sorted by Value, so
                        ' the empty-valued Null row comes ahead of non-empty labels; without
                        ' WithNullRow the query's own order is kept.
                        Values_ = "Select [Key], Value From (Select Null As [Key], '' As Value " & _
                            "UNION SELECT CAST([Key] AS VARCHAR(MAX)), CAST([Value] AS VARCHAR(MAX)) FROM (" & Values_ & ") SubQ) As SomeTable Order By Value"
                    End If
                    Return Session.Connections.ReturnRS(Values_, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
                Else
                    ' Builds a disconnected in-memory recordset. Both fields are 100-character
                    ' varchar, so longer keys and labels are cut by Left below.
                    rs = New ADODB.Recordset
                    rs.Fields.Append("Key", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
                    rs.Fields.Append("Value", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
                    rs.Open()
                    If WithNullRow Then
                        rs.AddNew()
                        rs.Fields(0).Value = DBNull.Value
                        rs.Fields(1).Value = ""
                        rs.Update()
                    End If
                    Values = Common.SplitCSV(Values_)
                    i = 0
                    Do While i < UBound(Values)
                        rs.AddNew()
                        rs.Fields(0).Value = Left(Values(i), 100)
                        rs.Fields(1).Value = Left(Values(i + 1), 100)
                        rs.Update()
                        i = i + 2
                    Loop
                    ' Returns to the first row after the appends; on an empty recordset BOF is
                    ' True and MoveFirst is skipped.
                    If Not rs.BOF Then rs.MoveFirst()
                    Return rs
                End If
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Reverse lookup from label to key. Every entry is scanned and compared
        ''' case-insensitively, and the key returned is the lowercased one stored by
        ''' GetValuesAsDictionary. With the built-in ListPriceType list, "mgmt cost + percent"
        ''' returns "s%". If several keys share the label, the last one met in Hashtable order wins;
        ''' with no match or no list, the input is returned unchanged.
        ''' </summary>
        Public Function ConvertToKey(Value As String) As String Implements IImpExpColumn.ConvertToKey
            Dim Result As String = Value
            Dim m_ValuesAsDictionary As Hashtable

            ' The list is rebuilt on each call, so a SQL-based list is queried every time.
            m_ValuesAsDictionary = Me.GetValuesAsDictionary
            If m_ValuesAsDictionary IsNot Nothing Then
                For Each Key In m_ValuesAsDictionary.Keys
                    If UCase(m_ValuesAsDictionary(Key)) = UCase(Value) Then
                        Result = CType(Key, String)
                    End If
                Next
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Key to label, with keys compared case-insensitively. With the built-in ListPriceType
        ''' list, "c$" and "C$" both give "Average/Standard Cost + Amount"; unmatched input is
        ''' returned as is.
        ''' </summary>
        Public Function ConvertToValue(Value As String) As String Implements IImpExpColumn.ConvertToValue
            Dim Result As String = Value
            Dim m_ValuesAsDictionary As Hashtable

            m_ValuesAsDictionary = Me.GetValuesAsDictionary
            If m_ValuesAsDictionary IsNot Nothing Then
                For Each Key In m_ValuesAsDictionary.Keys
                    If UCase(Key) = UCase(Value) Then
                        Result = m_ValuesAsDictionary(Key)
                    End If
                Next
            End If
            Return Result
        End Function
    End Class

End Namespace
