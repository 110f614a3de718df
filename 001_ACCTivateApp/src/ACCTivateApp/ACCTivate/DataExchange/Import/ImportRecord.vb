Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
    ''' <summary>
    ''' One table's current record of an import: the host's recordset, positioned on the record.
    ''' In bulk mode the field values are read once into memory, changed there by index, and
    ''' written back to the record by EndBulkMode.
    ''' </summary>
    Public Class ImportRecord
        Implements IImportRecord

        Private m_Values() As Object

        ''' <summary>
        ''' The host's recordset helper is not needed to read or write one record.
        ''' </summary>
        Public Sub New(Optional ByVal RecordsetUtilities As IRecordsetUtilities = Nothing)
        End Sub

        <CLSCompliant(False)>
        Public Property rs As ADODB.Recordset

        Public ReadOnly Property InBulkMode As Boolean
            Get
                Return m_Values IsNot Nothing
            End Get
        End Property

        Public Sub StartBulkMode()
            ReDim m_Values(rs.Fields.Count - 1)
            For i As Integer = 0 To rs.Fields.Count - 1
                m_Values(i) = rs.Fields(i).Value
            Next
        End Sub

        ''' <summary>
        ''' Only the values that changed are written, so untouched fields keep their state.
        ''' </summary>
        Public Sub EndBulkMode()
            For i As Integer = 0 To rs.Fields.Count - 1
                If Not Object.Equals(rs.Fields(i).Value, m_Values(i)) Then rs.Fields(i).Value = m_Values(i)
            Next
            m_Values = Nothing
        End Sub

        ''' <summary>
        ''' The index of the named field; -1 when the recordset has none.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal ColumnName As String) As Integer
            Get
                For i As Integer = 0 To rs.Fields.Count - 1
                    If String.Equals(rs.Fields(i).Name, ColumnName, StringComparison.OrdinalIgnoreCase) Then Return i
                Next
                Return -1
            End Get
        End Property

        Public Property Value(ByVal Index As Integer) As Object
            Get
                Return If(InBulkMode, m_Values(Index), rs.Fields(Index).Value)
            End Get
            Set(ByVal NewValue As Object)
                If InBulkMode Then m_Values(Index) = NewValue Else rs.Fields(Index).Value = NewValue
            End Set
        End Property

        <CLSCompliant(False)>
        Public ReadOnly Property FieldType(ByVal Index As Integer) As ADODB.DataTypeEnum
            Get
                Return rs.Fields(Index).Type
            End Get
        End Property

        <CLSCompliant(False)>
        Public ReadOnly Property FieldAttributes(ByVal Index As Integer) As ADODB.FieldAttributeEnum
            Get
                Return CType(rs.Fields(Index).Attributes, ADODB.FieldAttributeEnum)
            End Get
        End Property

        Public ReadOnly Property FieldDefinedSize(ByVal Index As Integer) As Integer
            Get
                Return rs.Fields(Index).DefinedSize
            End Get
        End Property
    End Class
End Namespace
