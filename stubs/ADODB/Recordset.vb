' Stand-in for the ADODB COM library: Recordset. Every recordset is read whole into a DataTable
' (as a client cursor is); changes are written back with SqlClient commands, at once on Update or,
' with adLockBatchOptimistic, on UpdateBatch. Clones share the rows and their bookmarks.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace ADODB

    ''' <summary>The rows and columns that a recordset and its clones share.</summary>
    Friend Class RecordData
        Public Table As New DataTable With {.CaseSensitive = False}
        Public Columns As New List(Of ColumnInfo)
        Public Version As Integer
        Public BaseResolved As Boolean
        Private m_Bookmarks As New Dictionary(Of DataRow, Double)
        Private m_Rows As New Dictionary(Of Double, DataRow)

        Public Function BookmarkOf(ByVal Row As DataRow) As Double
            Dim B As Double
            If Not m_Bookmarks.TryGetValue(Row, B) Then
                B = m_Bookmarks.Count + 1
                m_Bookmarks.Add(Row, B)
                m_Rows.Add(B, Row)
            End If
            Return B
        End Function

        Public Function RowOf(ByVal Bookmark As Double) As DataRow
            Dim Row As DataRow = Nothing
            m_Rows.TryGetValue(Bookmark, Row)
            Return Row
        End Function
    End Class

    Public Class Recordset
        Friend Data As New RecordData
        Private m_Fields As Fields
        Private m_View As New List(Of DataRow)
        Private m_ViewVersion As Integer
        Private m_Pos As Integer
        Private m_State As ObjectStateEnum = ObjectStateEnum.adStateClosed
        Private m_Connection As Connection
        Private m_Command As Command
        Private m_Filter As Object = FilterGroupEnum.adFilterNone
        Private m_Sort As String = ""
        Private m_EditMode As EditModeEnum = EditModeEnum.adEditNone
        Private ReadOnly m_Properties As New Properties

        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        ''' <summary>
        ''' CursorLocation and CursorType are only stored here. Every recordset loads all of its
        ''' rows, so a forward-only recordset still allows MovePrevious and bookmarks, which ADO
        ''' refuses for a forward-only cursor.
        ''' </summary>
        Public Property CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
        Public Property LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly

        Public Sub New()
            m_Fields = New Fields(Me)
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return m_Fields
            End Get
        End Property

        ''' <summary>rs!Name and rs("Name") are rs.Fields("Name").</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return m_Fields(Index)
            End Get
        End Property

        Public ReadOnly Property Properties As Properties
            Get
                Return m_Properties
            End Get
        End Property

        Public ReadOnly Property State As Integer
            Get
                Return m_State
            End Get
        End Property

        Public ReadOnly Property EditMode As EditModeEnum
            Get
                Return m_EditMode
            End Get
        End Property

        Public Property ActiveConnection As Object
            Get
                Return m_Connection
            End Get
            Set(ByVal Value As Object)
                m_Connection = DirectCast(Value, Connection)
            End Set
        End Property

#Region "Open, Requery, Close, Clone"
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
            If CursorType <> CursorTypeEnum.adOpenUnspecified Then Me.CursorType = CursorType
            If LockType <> LockTypeEnum.adLockUnspecified Then Me.LockType = LockType
            If Source Is Nothing Then
                ' A recordset made from appended fields.
                m_State = ObjectStateEnum.adStateOpen
                RefreshView()
                Return
            End If
            If TypeOf Source Is Command Then
                m_Command = DirectCast(Source, Command)
            Else
                m_Command = New Command With {.CommandText = CStr(Source), .ActiveConnection = If(TryCast(ActiveConnection, Connection), m_Connection)}
                If Options <> -1 Then m_Command.CommandType = CType(Options And &HFF, CommandTypeEnum)
            End If
            m_Connection = m_Command.ActiveConnection
            Load()
        End Sub

        Private Sub Load()
            Data = New RecordData
            Using SqlCmd As SqlCommand = m_Command.CreateSqlCommand(m_Connection)
                Using Reader As SqlDataReader = SqlCmd.ExecuteReader
                    If Reader.FieldCount = 0 Then
                        m_State = ObjectStateEnum.adStateClosed
                    Else
                        Dim Schema As DataTable = Reader.GetSchemaTable
                        For i As Integer = 0 To Reader.FieldCount - 1
                            Dim SR As DataRow = Schema.Rows(i)
                            Dim Info As New ColumnInfo With {.Name = Reader.GetName(i), .Type = Field.ToAdoType(Reader.GetDataTypeName(i), Reader.GetFieldType(i))}
                            If Not IsDBNull(SR("ColumnSize")) Then Info.DefinedSize = CInt(SR("ColumnSize"))
                            If Not IsDBNull(SR("NumericPrecision")) Then Info.Precision = CByte(Math.Min(255, CInt(SR("NumericPrecision"))))
                            If Not IsDBNull(SR("NumericScale")) Then Info.NumericScale = CByte(Math.Min(255, CInt(SR("NumericScale"))))
                            Info.Attributes = FieldAttributeEnum.adFldUpdatable
                            If IsDBNull(SR("AllowDBNull")) OrElse CBool(SR("AllowDBNull")) Then Info.Attributes = Info.Attributes Or FieldAttributeEnum.adFldIsNullable Or FieldAttributeEnum.adFldMayBeNull
                            If Info.Type = DataTypeEnum.adLongVarChar OrElse Info.Type = DataTypeEnum.adLongVarWChar OrElse Info.Type = DataTypeEnum.adLongVarBinary Then Info.Attributes = Info.Attributes Or FieldAttributeEnum.adFldLong
                            AppendField(Info)
                        Next
                        Dim Values(Reader.FieldCount - 1) As Object
                        Data.Table.BeginLoadData()
                        While Reader.Read
                            Reader.GetValues(Values)
                            For i As Integer = 0 To Values.Length - 1
                                Values(i) = Field.ToAdoValue(Values(i))
                            Next
                            Data.Table.LoadDataRow(Values, True)
                        End While
                        Data.Table.EndLoadData()
                        m_State = ObjectStateEnum.adStateOpen
                    End If
                End Using
                m_Command.CopyOutputs(SqlCmd)
            End Using
            m_Filter = FilterGroupEnum.adFilterNone
            RefreshView()
        End Sub

        Friend Sub AppendField(ByVal Info As ColumnInfo)
            ' Column names may repeat in a query; the DataTable gets a unique name, ADO finds the first.
            Dim ColumnName As String = Info.Name
            Dim n As Integer = 1
            While Data.Table.Columns.Contains(ColumnName)
                n += 1
                ColumnName = Info.Name & "~" & n
            End While
            Data.Table.Columns.Add(ColumnName, Field.ToColumnType(Info.Type))
            Data.Columns.Add(Info)
        End Sub

        ''' <summary>
        ''' The Options argument is ignored in this stub. ADO passes it on as execute options for
        ''' the re-run command.
        ''' </summary>
        Public Sub Requery(Optional ByVal Options As Integer = -1)
            Load()
        End Sub

        ''' <summary>
        ''' Close here drops a pending edit without complaint and leaves EditMode as it was. ADO
        ''' raises an error when Close is called during an edit in immediate update mode and
        ''' requires Update or CancelUpdate first.
        ''' </summary>
        Public Sub Close()
            m_State = ObjectStateEnum.adStateClosed
            m_View = New List(Of DataRow)
        End Sub

        Public Function Clone(Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified) As Recordset
            Dim RS As New Recordset
            RS.Data = Data
            RS.m_Connection = m_Connection
            RS.m_Command = m_Command
            RS.m_State = m_State
            RS.CursorLocation = CursorLocation
            RS.CursorType = CursorType
            RS.LockType = If(LockType = LockTypeEnum.adLockUnspecified, Me.LockType, LockType)
            RS.RefreshView()
            Return RS
        End Function
#End Region

#Region "Rows in view: Filter, Sort, position"
        Public Property Filter As Object
            Get
                Return m_Filter
            End Get
            Set(ByVal Value As Object)
                ImplicitUpdate()
                m_Filter = If(Value Is Nothing OrElse (TypeOf Value Is String AndAlso CStr(Value) = ""), FilterGroupEnum.adFilterNone, Value)
                RefreshView()
            End Set
        End Property

        Public Property Sort As String
            Get
                Return m_Sort
            End Get
            Set(ByVal Value As String)
                m_Sort = If(Value, "")
                RefreshView()
            End Set
        End Property

        ''' <summary>ADO's "Field = NULL" is the DataView's "Field IS NULL".</summary>
        Private Shared Function ToRowFilter(ByVal Criteria As String) As String
            Criteria = Regex.Replace(Criteria, "<>\s*NULL\b", "IS NOT NULL", RegexOptions.IgnoreCase)
            Return Regex.Replace(Criteria, "(?<![<>])=\s*NULL\b", "IS NULL", RegexOptions.IgnoreCase)
        End Function

        Private Sub RefreshView()
            Dim Rows As IEnumerable(Of DataRow)
            If TypeOf m_Filter Is String Then
                Rows = New DataView(Data.Table, ToRowFilter(CStr(m_Filter)), m_Sort, DataViewRowState.CurrentRows).Cast(Of DataRowView).Select(Function(V) V.Row)
            ElseIf CInt(m_Filter) <> FilterGroupEnum.adFilterNone Then
                Rows = New DataView(Data.Table, "", m_Sort, DataViewRowState.Added Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Deleted).Cast(Of DataRowView).Select(Function(V) V.Row)
            Else
                Rows = New DataView(Data.Table, "", m_Sort, DataViewRowState.CurrentRows).Cast(Of DataRowView).Select(Function(V) V.Row)
            End If
            m_View = Rows.ToList
            m_ViewVersion = Data.Version
            m_Pos = 0
        End Sub

        ''' <summary>Takes in rows that a clone added or deleted, keeping the current row.</summary>
        Private Sub EnsureView()
            If m_ViewVersion = Data.Version OrElse m_State = ObjectStateEnum.adStateClosed Then Return
            Dim Current As DataRow = If(m_Pos >= 0 AndAlso m_Pos < m_View.Count, m_View(m_Pos), Nothing)
            Dim Pos As Integer = m_Pos
            RefreshView()
            m_Pos = If(Current Is Nothing, If(Pos < 0, -1, m_View.Count), m_View.IndexOf(Current))
            If m_Pos = -1 AndAlso Current IsNot Nothing Then m_Pos = Math.Min(Pos, m_View.Count)
        End Sub

        Friend ReadOnly Property CurrentRow As DataRow
            Get
                EnsureView()
                If m_Pos < 0 OrElse m_Pos >= m_View.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
                Return m_View(m_Pos)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                EnsureView()
                Return m_Pos >= m_View.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                EnsureView()
                Return m_Pos < 0 OrElse m_View.Count = 0
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                If m_State = ObjectStateEnum.adStateClosed Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                EnsureView()
                ' RecordCount counts the rows in view for every cursor type. ADO gives -1 for a
                ' forward-only cursor.
                Return m_View.Where(Function(R) R.RowState <> DataRowState.Detached AndAlso (R.RowState <> DataRowState.Deleted OrElse Not TypeOf m_Filter Is String AndAlso CInt(m_Filter) <> FilterGroupEnum.adFilterNone)).Count
            End Get
        End Property

        Public Property AbsolutePosition As Integer
            Get
                If EOF Then Return PositionEnum.adPosEOF
                If BOF Then Return PositionEnum.adPosBOF
                Return m_Pos + 1
            End Get
            Set(ByVal Value As Integer)
                ImplicitUpdate()
                m_Pos = Value - 1
            End Set
        End Property

        Public Property Bookmark As Object
            Get
                Return Data.BookmarkOf(CurrentRow)
            End Get
            Set(ByVal Value As Object)
                ImplicitUpdate()
                EnsureView()
                Dim i As Integer = m_View.IndexOf(Data.RowOf(CDbl(Value)))
                If i < 0 Then Throw New ArgumentException("The bookmark is invalid.")
                m_Pos = i
            End Set
        End Property

        Public ReadOnly Property Status As Integer
            Get
                Select Case CurrentRow.RowState
                    Case DataRowState.Added : Return RecordStatusEnum.adRecNew
                    Case DataRowState.Modified : Return RecordStatusEnum.adRecModified
                    Case DataRowState.Deleted : Return RecordStatusEnum.adRecDeleted
                End Select
                Return RecordStatusEnum.adRecUnmodified
            End Get
        End Property

        Public Sub MoveFirst()
            ImplicitUpdate()
            EnsureView()
            m_Pos = 0
        End Sub

        Public Sub MoveLast()
            ImplicitUpdate()
            EnsureView()
            m_Pos = m_View.Count - 1
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            ImplicitUpdate()
            m_Pos += 1
        End Sub

        Public Sub MovePrevious()
            If BOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            ImplicitUpdate()
            m_Pos -= 1
        End Sub

        Public Sub Find(ByVal Criteria As String, Optional ByVal SkipRecords As Integer = 0, Optional ByVal SearchDirection As SearchDirectionEnum = SearchDirectionEnum.adSearchForward, Optional ByVal Start As Object = Nothing)
            ImplicitUpdate()
            EnsureView()
            ' Find takes any DataTable.Select expression, including several columns joined with
            ' AND or OR. ADO accepts a criterion on a single column only.
            Dim Matches As New HashSet(Of DataRow)(Data.Table.Select(ToRowFilter(Criteria)))
            Dim i As Integer = If(Start Is Nothing, m_Pos, m_View.IndexOf(Data.RowOf(CDbl(Start))))
            Dim StepBy As Integer = If(SearchDirection = SearchDirectionEnum.adSearchBackward, -1, 1)
            i += SkipRecords * StepBy
            While i >= 0 AndAlso i < m_View.Count
                If Matches.Contains(m_View(i)) Then
                    m_Pos = i
                    Return
                End If
                i += StepBy
            End While
            m_Pos = If(StepBy = 1, m_View.Count, -1)
        End Sub
#End Region

#Region "Changes: AddNew, field values, Update, Delete, UpdateBatch"
        Public Sub AddNew(Optional ByVal FieldList As Object = Nothing, Optional ByVal Values As Object = Nothing)
            ImplicitUpdate()
            EnsureView()
            Dim Row As DataRow = Data.Table.NewRow
            Data.Table.Rows.Add(Row)
            Data.BookmarkOf(Row)
            Data.Version += 1
            m_View.Add(Row)
            m_ViewVersion = Data.Version
            m_Pos = m_View.Count - 1
            m_EditMode = EditModeEnum.adEditAdd
            If FieldList IsNot Nothing Then Update(FieldList, Values)
        End Sub

        Friend Sub SetValue(ByVal Index As Integer, ByVal Value As Object)
            Dim Row As DataRow = CurrentRow
            If m_EditMode = EditModeEnum.adEditNone Then
                Row.BeginEdit()
                m_EditMode = EditModeEnum.adEditInProgress
            End If
            Row(Index) = Value
        End Sub

        Public Sub Update(Optional ByVal Fields As Object = Nothing, Optional ByVal Values As Object = Nothing)
            If Fields IsNot Nothing Then
                If TypeOf Fields Is Array Then
                    For i As Integer = 0 To DirectCast(Fields, Array).Length - 1
                        Me.Fields(DirectCast(Fields, Array).GetValue(i)).Value = DirectCast(Values, Array).GetValue(i)
                    Next
                Else
                    Me.Fields(Fields).Value = Values
                End If
            End If
            If m_EditMode = EditModeEnum.adEditNone Then Return
            Dim Row As DataRow = CurrentRow
            Row.EndEdit()
            m_EditMode = EditModeEnum.adEditNone
            If LockType <> LockTypeEnum.adLockBatchOptimistic AndAlso m_Connection IsNot Nothing AndAlso m_Command IsNot Nothing Then
                WriteRow(Row)
                Row.AcceptChanges()
            End If
        End Sub

        Public Sub CancelUpdate()
            If m_EditMode = EditModeEnum.adEditAdd Then
                Dim Row As DataRow = CurrentRow
                m_View.RemoveAt(m_Pos)
                Data.Table.Rows.Remove(Row)
                Data.Version += 1
                m_ViewVersion = Data.Version
                ' After a cancelled AddNew this stub moves to the last row of the view. ADO makes
                ' the record that was current before AddNew current again.
                m_Pos = m_View.Count - 1
            ElseIf m_EditMode = EditModeEnum.adEditInProgress Then
                CurrentRow.CancelEdit()
            End If
            m_EditMode = EditModeEnum.adEditNone
        End Sub

        ''' <summary>Moving off an edited record saves it, as in ADO.</summary>
        Private Sub ImplicitUpdate()
            If m_EditMode <> EditModeEnum.adEditNone AndAlso m_State = ObjectStateEnum.adStateOpen Then Update()
        End Sub

        ''' <summary>
        ''' AffectRecords is ignored, so only the current row is deleted. In ADO, adAffectGroup
        ''' deletes every row that passes the current filter.
        ''' </summary>
        Public Sub Delete(Optional ByVal AffectRecords As AffectEnum = AffectEnum.adAffectCurrent)
            If m_EditMode = EditModeEnum.adEditAdd Then
                CancelUpdate()
                Return
            End If
            If m_EditMode = EditModeEnum.adEditInProgress Then CancelUpdate()
            Dim Row As DataRow = CurrentRow
            ' The deleted record stays current until the next move.
            If LockType <> LockTypeEnum.adLockBatchOptimistic AndAlso m_Connection IsNot Nothing AndAlso m_Command IsNot Nothing AndAlso Row.RowState <> DataRowState.Added Then
                Row.Delete()
                WriteRow(Row)
                Row.AcceptChanges()
            Else
                Row.Delete()
            End If
            Data.Version += 1
            m_ViewVersion = Data.Version
        End Sub

        ''' <summary>
        ''' AffectRecords is ignored, so every changed row of the shared table is written whatever
        ''' the filter. In ADO, adAffectCurrent or adAffectGroup limit the batch to the current row
        ''' or the filtered rows.
        ''' </summary>
        Public Sub UpdateBatch(Optional ByVal AffectRecords As AffectEnum = AffectEnum.adAffectAll)
            ImplicitUpdate()
            If m_Connection Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Dim Changed As List(Of DataRow) = Data.Table.Rows.Cast(Of DataRow).Where(Function(R) R.RowState <> DataRowState.Unchanged).ToList
            For Each Row As DataRow In Changed
                WriteRow(Row)
            Next
            For Each Row As DataRow In Changed
                Row.AcceptChanges()
            Next
            Data.Version += 1
        End Sub

        ''' <summary>
        ''' Finds, once, the table that the recordset's columns come from: the "Unique Table" property,
        ''' or else the first table after FROM in the query; then its columns and primary key.
        ''' </summary>
        Private Sub ResolveBase()
            If Data.BaseResolved Then Return
            Dim Text As String = m_Command.CommandText
            Dim Table As String = CStr(m_Properties("Unique Table").Value)
            If Table = "" AndAlso m_Command.CommandType = CommandTypeEnum.adCmdTable Then Table = Text.Trim
            If Table = "" Then
                Dim M As Match = Regex.Match(Text, "\bFROM\s+((?:\[[^\]]+\]|[\w#@$]+)(?:\.(?:\[[^\]]+\]|[\w#@$]+))*)", RegexOptions.IgnoreCase)
                If Not M.Success Then Throw New InvalidOperationException("Insufficient base table information for updating or refreshing.")
                Table = M.Groups(1).Value
            End If
            Dim TableColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using Cmd As New SqlCommand("SELECT * FROM " & Table & " WHERE 1=0", m_Connection.SqlConnection)
                Using Reader As SqlDataReader = Cmd.ExecuteReader
                    For i As Integer = 0 To Reader.FieldCount - 1
                        TableColumns.Add(Reader.GetName(i))
                    Next
                End Using
            End Using
            Dim Keys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using Cmd As New SqlCommand("SELECT k.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS c INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE k ON k.CONSTRAINT_NAME = c.CONSTRAINT_NAME AND k.TABLE_NAME = c.TABLE_NAME WHERE c.CONSTRAINT_TYPE = 'PRIMARY KEY' AND c.TABLE_NAME = @Table", m_Connection.SqlConnection)
                Cmd.Parameters.AddWithValue("@Table", Table.Split("."c).Last.Trim("["c, "]"c))
                Using Reader As SqlDataReader = Cmd.ExecuteReader
                    While Reader.Read
                        Keys.Add(Reader.GetString(0))
                    End While
                End Using
            End Using
            Dim Seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each Info As ColumnInfo In Data.Columns
                ' A name that repeats belongs to the table once, at its first place.
                If TableColumns.Contains(Info.Name) AndAlso Seen.Add(Info.Name) Then
                    Info.BaseTable = Table
                    Info.BaseColumn = Info.Name
                    Info.IsKey = Keys.Contains(Info.Name)
                End If
            Next
            Data.BaseResolved = True
        End Sub

        ''' <summary>Writes one added, changed or deleted row to its base table.</summary>
        Private Sub WriteRow(ByVal Row As DataRow)
            ResolveBase()
            Dim Cols As List(Of Integer) = Enumerable.Range(0, Data.Columns.Count).Where(Function(i) Data.Columns(i).BaseTable IsNot Nothing).ToList
            If Cols.Count = 0 Then Return
            Dim Table As String = Data.Columns(Cols(0)).BaseTable
            Using Cmd As New SqlCommand With {.Connection = m_Connection.SqlConnection, .CommandTimeout = m_Command.CommandTimeout}
                Dim AddParameter = Function(i As Integer, Value As Object) As String
                                       Dim Name As String = "@P" & (Cmd.Parameters.Count + 1)
                                       Dim SP As SqlParameter = Cmd.Parameters.Add(Name, Field.ToSqlDbType(Data.Columns(i).Type))
                                       SP.Value = Field.ToDotNetValue(Value, Data.Columns(i).Type)
                                       Return Name
                                   End Function
                If Row.RowState = DataRowState.Added Then
                    Dim Given As List(Of Integer) = Cols.Where(Function(i) Not IsDBNull(Row(i))).ToList
                    Cmd.CommandText = "INSERT INTO " & Table & " (" & String.Join(", ", Given.Select(Function(i) "[" & Data.Columns(i).BaseColumn & "]")) & ") VALUES (" & String.Join(", ", Given.Select(Function(i) AddParameter(i, Row(i)))) & ")"
                    Cmd.ExecuteNonQuery()
                    Return
                End If
                Dim Changed As New List(Of Integer)
                If Row.RowState = DataRowState.Modified Then
                    Changed = Cols.Where(Function(i) Not Object.Equals(Row(i, DataRowVersion.Original), Row(i, DataRowVersion.Current))).ToList
                    If Changed.Count = 0 Then Return
                End If
                Dim WhereCols As List(Of Integer) = Cols.Where(Function(i) Data.Columns(i).IsKey).ToList
                If WhereCols.Count = 0 Then WhereCols = Cols.Where(Function(i) (Data.Columns(i).Attributes And FieldAttributeEnum.adFldLong) = 0).ToList
                Dim SetPart As String = String.Join(", ", Changed.Select(Function(i) "[" & Data.Columns(i).BaseColumn & "] = " & AddParameter(i, Row(i, DataRowVersion.Current))))
                Dim WherePart As String = String.Join(" AND ", WhereCols.Select(Function(i) If(IsDBNull(Row(i, DataRowVersion.Original)), "[" & Data.Columns(i).BaseColumn & "] IS NULL", "[" & Data.Columns(i).BaseColumn & "] = " & AddParameter(i, Row(i, DataRowVersion.Original)))))
                If Row.RowState = DataRowState.Deleted Then
                    Cmd.CommandText = "DELETE FROM " & Table & " WHERE " & WherePart
                Else
                    Cmd.CommandText = "UPDATE " & Table & " SET " & SetPart & " WHERE " & WherePart
                End If
                If Cmd.ExecuteNonQuery() = 0 Then Throw New DBConcurrencyException("Row cannot be located for updating. Some values may have been changed since it was last read.")
            End Using
        End Sub
#End Region

    End Class

End Namespace
