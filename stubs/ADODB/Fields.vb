' Stand-in for the ADODB COM library: Fields and Field. A field reads and writes the current
' row of its recordset; uniqueidentifier values are shown as "{XXXXXXXX-...}" strings, as ADO does.
Imports System.Data.SqlClient

Namespace ADODB

    ''' <summary>What a column is in the database: its ADO type, size, base table and key.</summary>
    Friend Class ColumnInfo
        ''' <summary>
        ''' Field values live in the recordset's DataRow, with GUIDs held as upper-case braced
        ''' strings, so the places where this stub does less than ADO are in Fields.Append and
        ''' UnderlyingValue.
        ''' </summary>
        Public Name As String
        Public Type As DataTypeEnum
        Public DefinedSize As Integer
        Public Attributes As FieldAttributeEnum
        Public Precision As Byte
        Public NumericScale As Byte
        Public BaseTable As String
        Public BaseColumn As String
        Public IsKey As Boolean
        Public IsReadOnly As Boolean
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly m_Recordset As Recordset

        Friend Sub New(ByVal Recordset As Recordset)
            m_Recordset = Recordset
        End Sub

        ''' <summary>
        ''' FieldValue is ignored in this stub, unlike ADO, which gives the new field that value.
        ''' </summary>
        Public Sub Append(ByVal Name As String, ByVal Type As DataTypeEnum, Optional ByVal DefinedSize As Integer = 0, Optional ByVal Attrib As FieldAttributeEnum = FieldAttributeEnum.adFldUnspecified, Optional ByVal FieldValue As Object = Nothing)
            m_Recordset.AppendField(New ColumnInfo With {.Name = Name, .Type = Type, .DefinedSize = DefinedSize, .Attributes = If(Attrib = FieldAttributeEnum.adFldUnspecified, 0, Attrib)})
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Recordset.Data.Columns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim Columns As List(Of ColumnInfo) = m_Recordset.Data.Columns
                If TypeOf Index Is String Then
                    For i As Integer = 0 To Columns.Count - 1
                        If String.Equals(Columns(i).Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return New Field(m_Recordset, i)
                    Next
                    Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                End If
                If CInt(Index) < 0 OrElse CInt(Index) >= Columns.Count Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Field(m_Recordset, CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Field(m_Recordset, i)).GetEnumerator
        End Function
    End Class

    Public Class Field
        Private ReadOnly m_Recordset As Recordset
        Private ReadOnly m_Index As Integer

        Friend Sub New(ByVal Recordset As Recordset, ByVal Index As Integer)
            m_Recordset = Recordset
            m_Index = Index
        End Sub

        Private ReadOnly Property Info As ColumnInfo
            Get
                Return m_Recordset.Data.Columns(m_Index)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Info.Name
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Return Info.Type
            End Get
        End Property

        Public ReadOnly Property DefinedSize As Integer
            Get
                Return Info.DefinedSize
            End Get
        End Property

        Public ReadOnly Property Attributes As Integer
            Get
                Return Info.Attributes
            End Get
        End Property

        Public ReadOnly Property Precision As Byte
            Get
                Return Info.Precision
            End Get
        End Property

        Public ReadOnly Property NumericScale As Byte
            Get
                Return Info.NumericScale
            End Get
        End Property

        Public ReadOnly Property ActualSize As Integer
            Get
                Dim V As Object = Value
                If IsDBNull(V) Then Return 0
                If TypeOf V Is String Then Return CStr(V).Length
                If TypeOf V Is Byte() Then Return DirectCast(V, Byte()).Length
                Return Info.DefinedSize
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim Row As DataRow = m_Recordset.CurrentRow
                If Row.RowState = DataRowState.Deleted Then Return Row(m_Index, DataRowVersion.Original)
                Return Row(m_Index)
            End Get
            Set(ByVal NewValue As Object)
                m_Recordset.SetValue(m_Index, ToColumnValue(NewValue, Info.Type))
            End Set
        End Property

        ''' <summary>The value as it was read from the database (or last saved to it).</summary>
        Public ReadOnly Property OriginalValue As Object
            Get
                Dim Row As DataRow = m_Recordset.CurrentRow
                If Row.HasVersion(DataRowVersion.Original) Then Return Row(m_Index, DataRowVersion.Original)
                Return DBNull.Value
            End Get
        End Property

        ''' <summary>
        ''' This stub returns the in-memory original value and never queries the database, unlike
        ''' ADO, where UnderlyingValue reads the field's current value from the data source,
        ''' including changes made by other users.
        ''' </summary>
        Public ReadOnly Property UnderlyingValue As Object
            Get
                Return OriginalValue
            End Get
        End Property

#Region "Conversions between ADO, the DataTable and SqlClient"
        ''' <summary>The value kept in the row: GUIDs as "{UPPER}" strings, Nothing as DBNull.</summary>
        Friend Shared Function ToColumnValue(ByVal Value As Object, ByVal Type As DataTypeEnum) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            If TypeOf Value Is Guid Then Return ToAdoValue(Value)
            If Type = DataTypeEnum.adGUID Then Return "{" & New Guid(CStr(Value)).ToString.ToUpperInvariant & "}"
            Return Value
        End Function

        ''' <summary>Turns a SqlClient value into the one ADO shows.</summary>
        Friend Shared Function ToAdoValue(ByVal Value As Object) As Object
            If Value Is Nothing Then Return DBNull.Value
            If TypeOf Value Is Guid Then Return "{" & DirectCast(Value, Guid).ToString.ToUpperInvariant & "}"
            Return Value
        End Function

        ''' <summary>Turns an ADO value into the one SqlClient takes for a column or parameter of this type.</summary>
        Friend Shared Function ToDotNetValue(ByVal Value As Object, ByVal Type As DataTypeEnum) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            Select Case Type
                Case DataTypeEnum.adGUID
                    If TypeOf Value Is Guid Then Return Value
                    If CStr(Value) = "" Then Return DBNull.Value
                    Return New Guid(CStr(Value))
                Case DataTypeEnum.adBoolean
                    Return CBool(Value)
                Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp
                    Return CDate(Value)
                Case DataTypeEnum.adInteger
                    Return CInt(Value)
                Case DataTypeEnum.adSmallInt
                    Return CShort(Value)
                Case DataTypeEnum.adBigInt
                    Return CLng(Value)
                Case DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedTinyInt
                    Return CByte(Value)
                Case DataTypeEnum.adCurrency, DataTypeEnum.adDecimal, DataTypeEnum.adNumeric
                    Return CDec(Value)
                Case DataTypeEnum.adDouble
                    Return CDbl(Value)
                Case DataTypeEnum.adSingle
                    Return CSng(Value)
            End Select
            Return Value
        End Function

        Friend Shared Function ToSqlDbType(ByVal Type As DataTypeEnum) As SqlDbType
            Select Case Type
                Case DataTypeEnum.adGUID : Return SqlDbType.UniqueIdentifier
                Case DataTypeEnum.adBoolean : Return SqlDbType.Bit
                Case DataTypeEnum.adInteger : Return SqlDbType.Int
                Case DataTypeEnum.adSmallInt : Return SqlDbType.SmallInt
                Case DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedTinyInt : Return SqlDbType.TinyInt
                Case DataTypeEnum.adBigInt : Return SqlDbType.BigInt
                Case DataTypeEnum.adCurrency : Return SqlDbType.Money
                Case DataTypeEnum.adDecimal, DataTypeEnum.adNumeric : Return SqlDbType.Decimal
                Case DataTypeEnum.adDouble : Return SqlDbType.Float
                Case DataTypeEnum.adSingle : Return SqlDbType.Real
                Case DataTypeEnum.adDate, DataTypeEnum.adDBTimeStamp : Return SqlDbType.DateTime
                Case DataTypeEnum.adDBDate : Return SqlDbType.Date
                Case DataTypeEnum.adDBTime : Return SqlDbType.Time
                Case DataTypeEnum.adChar : Return SqlDbType.Char
                Case DataTypeEnum.adWChar : Return SqlDbType.NChar
                Case DataTypeEnum.adVarWChar : Return SqlDbType.NVarChar
                Case DataTypeEnum.adLongVarChar : Return SqlDbType.Text
                Case DataTypeEnum.adLongVarWChar : Return SqlDbType.NText
                Case DataTypeEnum.adBinary : Return SqlDbType.Binary
                Case DataTypeEnum.adVarBinary, DataTypeEnum.adLongVarBinary : Return SqlDbType.VarBinary
                Case DataTypeEnum.adEmpty, DataTypeEnum.adVariant : Return SqlDbType.Variant
            End Select
            Return SqlDbType.VarChar
        End Function

        ''' <summary>The ADO type of a column by its SQL Server type name, or by its .NET type.</summary>
        Friend Shared Function ToAdoType(ByVal SqlTypeName As String, ByVal DotNetType As System.Type) As DataTypeEnum
            Select Case LCase(SqlTypeName)
                Case "uniqueidentifier" : Return DataTypeEnum.adGUID
                Case "varchar" : Return DataTypeEnum.adVarChar
                Case "char" : Return DataTypeEnum.adChar
                Case "nvarchar" : Return DataTypeEnum.adVarWChar
                Case "nchar" : Return DataTypeEnum.adWChar
                Case "text" : Return DataTypeEnum.adLongVarChar
                Case "ntext", "xml" : Return DataTypeEnum.adLongVarWChar
                Case "money", "smallmoney" : Return DataTypeEnum.adCurrency
                Case "decimal", "numeric" : Return DataTypeEnum.adNumeric
                Case "datetime", "smalldatetime", "datetime2" : Return DataTypeEnum.adDBTimeStamp
                Case "date" : Return DataTypeEnum.adDBDate
                Case "time" : Return DataTypeEnum.adDBTime
                Case "tinyint" : Return DataTypeEnum.adUnsignedTinyInt
                Case "image" : Return DataTypeEnum.adLongVarBinary
                Case "binary", "timestamp" : Return DataTypeEnum.adBinary
                Case "varbinary" : Return DataTypeEnum.adVarBinary
            End Select
            Select Case System.Type.GetTypeCode(DotNetType)
                Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
                Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
                Case TypeCode.Int32 : Return DataTypeEnum.adInteger
                Case TypeCode.Int64 : Return DataTypeEnum.adBigInt
                Case TypeCode.Byte : Return DataTypeEnum.adUnsignedTinyInt
                Case TypeCode.Single : Return DataTypeEnum.adSingle
                Case TypeCode.Double : Return DataTypeEnum.adDouble
                Case TypeCode.Decimal : Return DataTypeEnum.adNumeric
                Case TypeCode.DateTime : Return DataTypeEnum.adDBTimeStamp
            End Select
            If DotNetType Is GetType(Guid) Then Return DataTypeEnum.adGUID
            If DotNetType Is GetType(Byte()) Then Return DataTypeEnum.adVarBinary
            Return DataTypeEnum.adVarChar
        End Function

        ''' <summary>The .NET type a DataTable column holds for an ADO type (GUIDs are kept as strings).</summary>
        Friend Shared Function ToColumnType(ByVal Type As DataTypeEnum) As System.Type
            Select Case Type
                Case DataTypeEnum.adBoolean : Return GetType(Boolean)
                Case DataTypeEnum.adSmallInt : Return GetType(Short)
                Case DataTypeEnum.adInteger : Return GetType(Integer)
                Case DataTypeEnum.adBigInt : Return GetType(Long)
                Case DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedTinyInt : Return GetType(Byte)
                Case DataTypeEnum.adSingle : Return GetType(Single)
                Case DataTypeEnum.adDouble : Return GetType(Double)
                Case DataTypeEnum.adCurrency, DataTypeEnum.adDecimal, DataTypeEnum.adNumeric : Return GetType(Decimal)
                Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp : Return GetType(Date)
                Case DataTypeEnum.adDBTime : Return GetType(TimeSpan)
                Case DataTypeEnum.adBinary, DataTypeEnum.adVarBinary, DataTypeEnum.adLongVarBinary : Return GetType(Byte())
                Case DataTypeEnum.adChapter, DataTypeEnum.adVariant, DataTypeEnum.adEmpty : Return GetType(Object)
            End Select
            Return GetType(String)
        End Function
#End Region
    End Class

End Namespace
