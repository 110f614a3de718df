' Brings an existing SQL Server table, its indexes and its triggers into line with metadata rows
' held in m_dtTables, m_dtIndexes, m_dtIndexColumns and m_dtTriggers, using SMO objects plus raw
' T-SQL sent through m_oDB. VerifyTable first renames a mismatched identity column and drops
' columns the metadata does not list, then adds missing columns and alters any whose type, length,
' nullability, ROWGUIDCOL flag or default differs. CreateTable builds a whole table from the same
' column rows. VerifyIndex drops unknown or differing indexes and then creates every metadata
' index the table lacks, and VerifyTrigger creates or rewrites the listed triggers. Every step
' reports progress through SendStatus, and names beginning with an underscore are left out of the
' column and index drop scans.
Imports Microsoft.SqlServer.Management.Smo

Namespace ACCTivateApp.ACCTivate
Partial Public Class DBVerify
    Implements ACCTivateAppInterfaces.IDBVerify, ACCTivateAppInterfaces.IDBVerifyEventHookup

#Region "Table Verification"

    ''' <summary>
    ''' Works in three passes over one table: the identity rename, removal of columns absent from
    ''' metadata, then an add-or-alter pass over each metadata column in Sequence order. bSBVDeleted
    ''' makes DeleteSchemaBoundViewsReferencing run at most once per call, before the first column
    ''' drop or alter.
    ''' </summary>
    Private Sub VerifyTable(ByVal tblDB As Table)
        Dim cls As ColumnCollection = tblDB.Columns
        Dim bSBVDeleted As Boolean = False
        Dim sIdCol As String = ""
        Dim sNewId As String = ""

        'STEP 1: Verify that no columns not found in new metadata exist in database

        'Check for id column that needs renamed
        Dim sNewIdCol() As DataRow = m_dtTables.Select(String.Format("Name='{0}' AND ColumnType='identity'", tblDB.Name))
        ' Only the first identity row is used; if the metadata has none, sNewId stays empty and
        ' the rename below is skipped.
        If sNewIdCol.Length > 0 Then sNewId = CType(sNewIdCol(0)("ColumnName"), String)

        'see if the database table has an id column
        Dim ColIdDB As Column
        ' Stops at the first identity column found, since SQL Server allows only one per table.
        For Each ColIdDB In cls
            If ColIdDB.Identity Then
                sIdCol = ColIdDB.Name
                Exit For
            End If
        Next

        ' The rename needs an identity column on both sides with names that differ ignoring case.
        ' For example, metadata "OrderID" against database "orderid" does nothing, while metadata
        ' "OrderID" against database "ID" runs sp_rename 'Tbl.ID','OrderID','COLUMN'.
        If sNewId <> "" AndAlso sIdCol <> "" AndAlso Not sNewId.Equals(sIdCol, StringComparison.InvariantCultureIgnoreCase) Then
            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Column, sIdCol, "Autonumber column renamed to " & sNewId)
            m_oDB.ExecuteNonQuery(String.Format("sp_rename '{0}.{1}','{2}','COLUMN'", tblDB.Name, sIdCol, sNewId))
            ' Reloads the SMO collection so the scan below sees the new name; with stale data, the
            ' old name would not match any metadata row and would be queued for dropping.
            cls.Refresh()
        End If

        ' Names are collected first and dropped after the scan, so cls is not changed while it is
        ' being enumerated.
        Dim lsDeletedCols As New List(Of String)
        Dim ColDB As Column
        For Each ColDB In cls
            ' Columns whose names start with an underscore are kept even when the metadata does
            ' not list them.
            If Not ColDB.Name.StartsWith("_") Then
                If m_dtTables.Select(String.Format("Name='{0}' AND ColumnName='{1}'", tblDB.Name, ColDB.Name)).Length = 0 Then
                    lsDeletedCols.Add(ColDB.Name)
                End If
            End If
        Next

        ' The order is fixed: every doomed column goes to DeleteIndexReferencing and the views are
        ' handled once, then default constraints are dropped, and only then the columns. SQL
        ' Server refuses to drop a column that a default constraint is still bound to.
        If (lsDeletedCols.Count > 0) Then
            Dim colName As String
            For Each colName In lsDeletedCols
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Deleted, ACCTivateAppInterfaces.DBVObjectTypes.Column, colName, "Index")
                DeleteIndexReferencing(tblDB, colName)
                If Not bSBVDeleted Then
                    DeleteSchemaBoundViewsReferencing(tblDB.Name) 'table is about to change
                    bSBVDeleted = True
                End If
            Next

            For Each colName In lsDeletedCols
                If tblDB.Columns(colName).DefaultConstraint IsNot Nothing Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Deleted, ACCTivateAppInterfaces.DBVObjectTypes.Column, colName, "Column Default")
                    tblDB.Columns(colName).DefaultConstraint.Drop()
                End If
            Next

            For Each colName In lsDeletedCols
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Deleted, ACCTivateAppInterfaces.DBVObjectTypes.Column, colName, "Column")
                tblDB.Columns(colName).Drop()
            Next
        End If

        'STEP 2: Verify that all columns in new metadata are found in database
        'STEP 3: Verify all metadata found in database matches metadata desired

        'get columns from meta data for this table
        Dim drsColumns() As DataRow = m_dtTables.Select("Name='" + tblDB.Name + "'", "Sequence")
        ' sIDColName is set only when the metadata primary key has exactly one column. It names
        ' the uniqueidentifier column that should carry ROWGUIDCOL; with a two-column key it stays
        ' empty and no column should have the flag.
        Dim drsIndexes() As DataRow = m_dtIndexes.Select("TableName='" & tblDB.Name & "' AND PrimaryKey=1")
        Dim sIDColName As String = ""
        If drsIndexes.Length > 0 Then
            'see if primary key is single column
            Dim drsIndexColumns() As DataRow = m_dtIndexColumns.Select("TableName='" & tblDB.Name & "' AND IndexName='" & CType(drsIndexes(0)("IndexName"), String) & "'")
            If drsIndexColumns.Length = 1 Then sIDColName = CType(drsIndexColumns(0)("ColumnName"), String)
        End If
        ' Records only ADD COLUMN work; it decides whether the column collection is refreshed at
        ' the end.
        Dim bTableAltered As Boolean = False

        'loop through columns in metadata verifying database table matches
        For Each drColumn As DataRow In drsColumns
            ' When set, this means "do not add this column"; it is raised only by a malformed
            ' decimal specification.
            Dim bShouldDelete As Boolean = False

            'Get the attributes for this column from metadata
            Dim sColName As String = CType(drColumn("ColumnName"), String)
            Dim sColType As String = CType(drColumn("ColumnType"), String)

            'see if this column is in the database
            'STEP 2: Verify all columns in metadata are found in database
            If Not cls.Contains(sColName) Then
                'report by consuming event
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Added, ACCTivateAppInterfaces.DBVObjectTypes.Column, sColName, "")
                Dim sAddColSql As String = "ALTER TABLE [" & tblDB.Name & "] ADD [" & sColName & "] "
                If sColType = "identity" Then
                    sAddColSql &= "int IDENTITY"
                ElseIf sColType.StartsWith("decimal") Then
                    ' Metadata stores decimals as "decimal.precision.scale". For example,
                    ' "decimal.18.4" splits into three parts and gives decimal(18,4), while
                    ' "decimal.18" has two parts, is reported as an error, and the column is not
                    ' added.
                    Dim sType() As String = sColType.Split("."c)
                    If sType.Length = 3 Then
                        sAddColSql &= "decimal(" & sType(1) & "," & sType(2) & ")"
                    Else
                        SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.ErrorType, ACCTivateAppInterfaces.DBVObjectTypes.Column, sColName, "Error in decimal data type specification")
                        bShouldDelete = True
                    End If
                Else
                    sAddColSql &= sColType
                    ' Only the four string types named in ColumnTypeHasLength get a length suffix;
                    ' for example, "nvarchar" with ColumnLength 50 gives nvarchar(50).
                    If ColumnTypeHasLength(sColType) Then sAddColSql &= "(" & CType(drColumn("ColumnLength"), String) & ")"
                End If
                ' An explicit DRIDefault wins. Otherwise a NOT NULL column gets an implied
                ' default, '' for string types and 0 for int, because SQL Server needs a default
                ' to add a NOT NULL column to a table that already has rows. NOT NULL columns of
                ' other types get no default from this branch.
                If CType(drColumn("DRIDefault"), String) <> "" Then
                    sAddColSql &= " DEFAULT " & CType(drColumn("DRIDefault"), String)
                ElseIf Not CType(drColumn("AllowNulls"), Boolean) Then
                    If ColumnTypeHasLength(sColType) Then
                        sAddColSql &= " DEFAULT ''"
                    ElseIf sColType = "int" Then
                        sAddColSql &= " DEFAULT 0"
                    End If
                End If
                If CType(drColumn("AllowNulls"), Boolean) Then
                    sAddColSql &= " NULL"
                Else
                    sAddColSql &= " NOT NULL"
                End If

                'don't add the column if there was something wrong with the definition
                If bShouldDelete Then Continue For

                m_oDB.ExecuteNonQuery(sAddColSql)
                bTableAltered = True
            Else
                'column is in database already; let's check mainline attributes
                Dim bUpdateRequired As Boolean = False

                'report by consuming event
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Checked, ACCTivateAppInterfaces.DBVObjectTypes.Column, sColName, "")

                ' smoCol and colCheck refer to the same SMO column. colCheck is used for the
                ' comparisons and cleared before the fix-up, which then goes through smoCol.
                Dim smoCol As Column = cls(sColName)
                Dim colCheck As Column = smoCol
                'STEP 3a: Verify column data type matches
                Dim sSmoType As String
                ' Puts the database type into the metadata's string format so the two can be
                ' compared directly. A decimal(10,2) column becomes "decimal.10.2"; other types
                ' use the lower-cased SqlDataType name, so NVarChar becomes "nvarchar".
                If colCheck.DataType.SqlDataType = SqlDataType.Decimal Then
                    sSmoType = String.Format("decimal.{0}.{1}", colCheck.DataType.NumericPrecision, colCheck.DataType.NumericScale)
                Else
                    sSmoType = colCheck.DataType.SqlDataType.ToString.ToLowerInvariant
                End If
                ' A metadata type of "identity" is excluded from this comparison, so the data type
                ' of an identity column is not checked here.
                If sSmoType <> sColType AndAlso sColType <> "identity" Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Column, colCheck.Name, "Datatype")
                    bUpdateRequired = True
                    'drop the default if there is one as it will need to be recreated after the type change
                    If colCheck.DefaultConstraint IsNot Nothing Then
                        colCheck.DefaultConstraint.Drop()
                        colCheck.Properties.SetDirty("DefaultConstraintName", False)
                    End If
                End If

                'Check RowGuidCol
                If sSmoType = "uniqueidentifier" AndAlso sIDColName.Equals(colCheck.Name, StringComparison.InvariantCultureIgnoreCase) <> colCheck.RowGuidCol Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Column, colCheck.Name, "RowGuidCol")
                    bUpdateRequired = True
                End If

                'Check Length
                If ColumnTypeHasLength(sColType) AndAlso colCheck.DataType.MaximumLength <> CType(drColumn("ColumnLength"), Integer) Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Column, colCheck.Name, "Length")
                    bUpdateRequired = True
                End If

                'Check Nullablilty
                If colCheck.Nullable <> CType(drColumn("AllowNulls"), Boolean) Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Column, colCheck.Name, "AllowNulls")
                    bUpdateRequired = True
                End If

                Dim sDefault As String
                ' The default comparison is skipped for ROWGUIDCOL columns.
                If Not colCheck.RowGuidCol Then
                    'Check Default
                    If colCheck.DefaultConstraint Is Nothing Then
                        sDefault = ""
                    Else
                        ' SQL Server keeps default text wrapped in parentheses, such as "((0))".
                        ' RemoveParens reduces that to "0" so it can match the metadata value,
                        ' compared ignoring case.
                        sDefault = RemoveParens(colCheck.DefaultConstraint.Text)
                    End If
                    If Not sDefault.Equals(CType(drColumn("DRIDefault"), String), StringComparison.InvariantCultureIgnoreCase) Then
                        SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Column, colCheck.Name, "DRIDefault")
                        bUpdateRequired = True
                    End If
                    If colCheck.Properties("DefaultConstraintName").Dirty Then
                        'for some reason, this will get marked as dirty when the default is changed
                        'but not when it's added.
                        'Things run better when this is cleaned up
                        colCheck.Properties.SetDirty("DefaultConstraintName", False)
                    End If
                End If

                'fix column attributes
                colCheck = Nothing
                ' The fix-up runs once per column, however many attributes differed. The column
                ' goes to DeleteIndexReferencing and the table's schema-bound views are handled
                ' once before anything is altered, since such dependencies can block ALTER COLUMN.
                If bUpdateRequired Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Fixed, ACCTivateAppInterfaces.DBVObjectTypes.Column, sColName, "")
                    DeleteIndexReferencing(tblDB, sColName)
                    If Not bSBVDeleted Then
                        DeleteSchemaBoundViewsReferencing(tblDB.Name) 'table is about to change
                        bSBVDeleted = True
                    End If

                    'apply default first to avoid the problems in SQL 2012 & change type
                    If Not CType(drColumn("AllowNulls"), Boolean) AndAlso CType(drColumn("DRIDefault"), String) <> "" Then
                        Dim sUpdSql As String = "UPDATE [" & tblDB.Name & "] SET [" & sColName & "]=" & CType(drColumn("DRIDefault"), String) & " WHERE [" & sColName & "] IS NULL"
                        m_oDB.ExecuteNonQuery(sUpdSql)
                    End If

                    'change what we need to
                    'changes appear not to take on SQL 2005 unless you reassign the entire datatype
                    'get changes in first
                    Dim iPrecision As Integer
                    ' iScale starts at 0, and iPrecision stays at VB's default of 0 when the
                    ' specification has no precision part.
                    Dim iScale As Integer = 0
                    ' Turns the metadata type back into an SqlDataType name: "decimal.12.3" gives
                    ' decimal with precision 12 and scale 3, "identity" becomes int, and other
                    ' names pass through. Enum.Parse ignores case, so "nvarchar" maps to NVarChar;
                    ' a name with no matching enum member throws.
                    If sColType.StartsWith("decimal") Then
                        sSmoType = "decimal"
                        Dim aTypes As String() = sColType.Split("."c)
                        If aTypes.Length >= 2 Then iPrecision = Integer.Parse(aTypes(1))
                        If aTypes.Length >= 3 Then iScale = Integer.Parse(aTypes(2))
                    ElseIf sColType = "identity" Then
                        sSmoType = "int"
                    Else
                        sSmoType = sColType
                    End If
                    Dim dts As SqlDataType = CType([Enum].Parse(GetType(SqlDataType), sSmoType, True), SqlDataType)
                    If sSmoType = "decimal" Then
                        smoCol.DataType = New DataType(dts, iPrecision, iScale)
                    ElseIf ColumnTypeHasLength(sColType) Then
                        smoCol.DataType = New DataType(dts, CType(drColumn("ColumnLength"), Integer))
                    Else
                        smoCol.DataType = New DataType(dts)
                    End If
                    ' ROWGUIDCOL and nullability are set from the metadata together with the full
                    ' data type, and a single Alter call applies them all.
                    smoCol.RowGuidCol = dts = SqlDataType.UniqueIdentifier AndAlso sColName.Equals(sIDColName, StringComparison.InvariantCultureIgnoreCase)
                    smoCol.Nullable = CType(drColumn("AllowNulls"), Boolean)
                    smoCol.Alter()

                    'now that we've got that done, apply changes to the default
                    If CType(drColumn("DRIDefault"), String) <> "" Then
                        Dim defOld As DefaultConstraint = smoCol.DefaultConstraint       'drop the one we had
                        If defOld IsNot Nothing Then smoCol.DefaultConstraint.Drop()
                        Dim defNew As DefaultConstraint = smoCol.AddDefaultConstraint
                        defNew.Text = CType(drColumn("DRIDefault"), String)
                        defNew.Create()
                        defNew = Nothing
                    Else
                        If smoCol.DefaultConstraint IsNot Nothing AndAlso smoCol.DefaultConstraint.Text <> "" Then
                            smoCol.DefaultConstraint.Drop()
                        End If
                    End If
                End If
            End If
        Next

        'when columns are added and the table has indexes on it you get strange behaviors from SMO
        'the next code block fixes some of them
        If bTableAltered Then
            ' Reloads the column collection so that columns added by ALTER TABLE are visible to
            ' later lookups through tblDB.Columns.
            tblDB.Columns.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Decides which types carry a length in the metadata: the four string types listed, as checked
    ''' by Common.IsIn.
    ''' </summary>
    Private Function ColumnTypeHasLength(ByVal ColType As String) As Boolean

        Return Common.IsIn(ColType, "varchar", "char", "nvarchar", "nchar")

    End Function

    ''' <summary>
    ''' Strips a matching outer pair of parentheses as long as both ends have one, so "((0))"
    ''' becomes "(0)" and then "0". An empty string is returned unchanged.
    ''' </summary>
    Private Shared Function RemoveParens(s As String) As String
        While s.StartsWith("(") And s.EndsWith(")")
            s = s.Substring(1, s.Length - 2)
        End While
        Return s
    End Function

    ''' <summary>
    ''' Builds one CREATE TABLE statement from the metadata rows in Sequence order. Each column is
    ''' prefixed with ", " and the leading comma is cut off by Substring(1) at the end; for example,
    ''' ", [ID] int IDENTITY NOT NULL, [Name] varchar(50) NULL" becomes CREATE TABLE [T] ( [ID] ...
    ''' NULL). With no rows, sSQL is empty and Substring(1) throws. No implied NOT NULL defaults are
    ''' added, since a new table has no rows to fill.
    ''' </summary>
    Private Sub CreateTable(ByVal TableName As String)
        Dim sSQL As String = ""

        Dim drsColumns() As DataRow = m_dtTables.Select("Name='" + TableName + "'", "Sequence")
        For Each drColumn As DataRow In drsColumns
            Dim sColName As String = CType(drColumn("ColumnName"), String)
            Dim sColType As String = CType(drColumn("ColumnType"), String)
            sSQL = sSQL & ", [" & sColName & "] "
            If sColType = "identity" Then
                sSQL = sSQL & "int IDENTITY"
            ElseIf sColType.StartsWith("decimal") Then
                Dim sDecType() As String = sColType.Split("."c)
                If sDecType.Length = 3 Then
                    sSQL = sSQL & "decimal(" & sDecType(1) & "," & sDecType(2) & ")"
                Else
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.ErrorType, ACCTivateAppInterfaces.DBVObjectTypes.Column, sColName, "Error in decimal data type specification")
                    Exit Sub    'exit the sub, not loop, and don't attempt to create the table
                End If
            Else
                sSQL = sSQL & sColType
                If ColumnTypeHasLength(sColType) Then sSQL = sSQL & "(" & CType(drColumn("ColumnLength"), String) & ")"
            End If
            If CType(drColumn("DRIDefault"), String) <> "" Then sSQL = sSQL & " DEFAULT " & CType(drColumn("DRIDefault"), String)
            If CType(drColumn("AllowNulls"), Boolean) Then
                sSQL = sSQL & " NULL"
            Else
                sSQL = sSQL & " NOT NULL"
            End If
        Next

        'finish the SQL command
        sSQL = "CREATE TABLE [" & TableName & "] (" & sSQL.Substring(1) & ")"
        m_oDB.ExecuteNonQuery(sSQL)

    End Sub

#End Region

#Region "Index Verification"

    ''' <summary>
    ''' Indexes are matched by name. A metadata index that differs in key type, uniqueness, column
    ''' count, column membership or Included flag is queued with the unknown ones and dropped. The
    ''' second metadata pass then creates any name colIndexesDB no longer contains, so a differing
    ''' index is rebuilt from the metadata. Column order is not compared.
    ''' </summary>
    Private Sub VerifyIndex(ByVal tblDB As Table)
        Dim IndexDB As Index
        Dim drsIndexes() As DataRow
        Dim drsIndexColumns() As DataRow
        Dim colIndexesDB As IndexCollection
        Dim bExists As Boolean

        'check for no longer existing indexes (STEP 1)
        Dim lsDelIndexes As New List(Of String)
        colIndexesDB = tblDB.Indexes
        For Each IndexDB In colIndexesDB
            If Not IndexDB.Name.StartsWith("_") Then
                drsIndexes = m_dtIndexes.Select("TableName='" + tblDB.Name + "' AND IndexName='" + IndexDB.Name + "'")
                If drsIndexes.Length = 0 Then
                    lsDelIndexes.Add(IndexDB.Name)
                End If
            End If
        Next

        'check indexes in metadata to verify they match database (STEP 2a)
        drsIndexes = m_dtIndexes.Select("TableName='" + tblDB.Name + "'")
        For Each drIndex As DataRow In drsIndexes
            'get columns relating to index
            drsIndexColumns = m_dtIndexColumns.Select("TableName='" & tblDB.Name & "' AND IndexName='" & CType(drIndex("IndexName"), String) & "'")

            'check if index exists
            If colIndexesDB.Contains(CType(drIndex("IndexName"), String)) Then
                'it does; see if it matches
                Dim Index As Index = colIndexesDB(CType(drIndex("IndexName"), String))

                bExists = False
                Dim icolcls As IndexedColumnCollection = Index.IndexedColumns
                ' The PrimaryKey flag maps to DriPrimaryKey and everything else to None, so a
                ' database index of any other key type counts as changed. Uniqueness is compared
                ' only for indexes that are not primary keys. Because of the ElseIf chain, only
                ' the first of these three mismatches is reported.
                If Index.IndexKeyType <> If(CType(drIndex("PrimaryKey"), Boolean), IndexKeyType.DriPrimaryKey, IndexKeyType.None) Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Index, Index.Name, "Key Type")
                    bExists = True
                ElseIf Index.IndexKeyType <> IndexKeyType.DriPrimaryKey AndAlso Index.IsUnique <> CType(drIndex("Unique"), Boolean) Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Index, Index.Name, "Unique")
                    bExists = True
                ElseIf icolcls.Count <> drsIndexColumns.Length Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Index, Index.Name, "Column lists")
                    bExists = True
                Else
                    ' With equal counts, every database column must also have a metadata row. A
                    ' missing row ends the scan; an Included mismatch does not, so one index can
                    ' produce several Included reports.
                    For Each IndexColumn As IndexedColumn In icolcls
                        Dim drsIDXCol() As DataRow = m_dtIndexColumns.Select("TableName='" & tblDB.Name & "' AND IndexName='" & Index.Name & "' AND ColumnName='" & IndexColumn.Name & "'")
                        If drsIDXCol.Length = 0 Then
                            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Index, Index.Name, "Column lists")
                            bExists = True
                            Exit For
                        End If
                        If CType(drsIDXCol(0)("Included"), Boolean) <> IndexColumn.IsIncluded Then
                            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Index, Index.Name, "Included")
                            bExists = True
                        End If

                    Next
                End If

                If bExists Then
                    lsDelIndexes.Add(Index.Name)
                End If
            End If
        Next

        'drop whatever indexes need to be dropped
        For Each sIndexName As String In lsDelIndexes
            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Deleted, ACCTivateAppInterfaces.DBVObjectTypes.Index, sIndexName, "")
            ' Drops happen only after both scans, so colIndexesDB is not changed while it is being
            ' enumerated.
            colIndexesDB(sIndexName).Drop()
        Next

        'loop through metadata indexes adding them if they don't exist (STEP 2b)
        drsIndexes = m_dtIndexes.Select("TableName='" + tblDB.Name + "'")
        For Each drIndex As DataRow In drsIndexes
            Dim sIdxName As String = CType(drIndex("IndexName"), String)
            ' Checked is reported for every metadata index, including ones just dropped and now
            ' being recreated.
            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Checked, ACCTivateAppInterfaces.DBVObjectTypes.Index, sIdxName, "")
            If Not colIndexesDB.Contains(sIdxName) Then
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Added, ACCTivateAppInterfaces.DBVObjectTypes.Index, sIdxName, "")
                Dim Index As New Index(tblDB, sIdxName)
                With Index
                    Dim aryDRICols() As DataRow = m_dtIndexColumns.Select("TableName='" + tblDB.Name + "' AND IndexName='" & sIdxName & "'")

                    Dim sFullTextPropertyCol As String = ""
                    If aryDRICols.Length = 1 Then
                        Dim Col As Column = tblDB.Columns(CType(aryDRICols(0)("ColumnName"), String))
                        If Col.DataType.SqlDataType = SqlDataType.UniqueIdentifier Then
                            sFullTextPropertyCol = CType(aryDRICols(0)("ColumnName"), String)   'save the full text property col
                        End If
                    End If
                    .IndexKeyType = If(CType(drIndex("PrimaryKey"), Boolean), IndexKeyType.DriPrimaryKey, IndexKeyType.None)
                    .IsUnique = CType(drIndex("Unique"), Boolean)
                    For Each drICol As DataRow In aryDRICols
                        ' Columns are added in the order Select returns them, since no sort
                        ' expression is given.
                        Dim Icol As New IndexedColumn(Index, CType(drICol("ColumnName"), String))
                        Icol.IsIncluded = CType(drICol("Included"), Boolean)
                        .IndexedColumns.Add(Icol)
                    Next
                    .Create()
                End With
            End If
        Next

    End Sub
#End Region

#Region "Trigger Verification"

    ''' <summary>
    ''' The metadata SQL holds the trigger text that follows the ON clause, split at the first " AS
    ''' ". For example, "FOR INSERT AS SET NOCOUNT ON" gives the header "CREATE TRIGGER [T] ON [Tbl]
    ''' FOR INSERT AS " and the body "SET NOCOUNT ON". Triggers that exist on the table but not in
    ''' the metadata are not touched.
    ''' </summary>
    Private Sub VerifyTrigger(ByVal tblDB As Table)
        Dim drsTrigger() As DataRow = m_dtTriggers.Select("TableName='" & tblDB.Name & "'")

        For Each drTrigger As DataRow In drsTrigger
            Dim TriggerName As String = CType(drTrigger("TriggerName"), String)
            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Checked, ACCTivateAppInterfaces.DBVObjectTypes.Trigger, TriggerName, "")
            Dim sTriggerSQL As String = CType(drTrigger("SQL"), String)
            Dim iASPoint As Integer = sTriggerSQL.IndexOf(" AS ")
            ' SQL with no " AS " is reported as Malformed SQL under the Checked status and
            ' skipped.
            If iASPoint < 0 Then
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Checked, ACCTivateAppInterfaces.DBVObjectTypes.Trigger, TriggerName, "Malformed SQL")
                Continue For
            End If
            Dim sTriggerHeader As String = "CREATE TRIGGER [" & TriggerName & "] ON [" & tblDB.Name & "] " & sTriggerSQL.Substring(0, iASPoint + 4)
            Dim sTriggerBody As String = sTriggerSQL.Substring(iASPoint + 4)
            ' New triggers are created in text mode, so the header and body are used exactly as
            ' built, with ANSI_NULLS and QUOTED_IDENTIFIER on.
            If Not tblDB.Triggers.Contains(TriggerName) Then
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Added, ACCTivateAppInterfaces.DBVObjectTypes.Trigger, TriggerName, "")
                Dim trg As New Trigger(tblDB, TriggerName)
                trg.TextMode = True
                trg.TextHeader = sTriggerHeader
                trg.TextBody = sTriggerBody
                trg.AnsiNullsStatus = True
                trg.QuotedIdentifierStatus = True
                trg.Create()
            Else
                Dim trg As Trigger = tblDB.Triggers(TriggerName)
                Dim bAdjust As Boolean = False
                If Not trg.AnsiNullsStatus Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Trigger, TriggerName, "ANSI NULLS")
                    bAdjust = True
                End If
                If Not trg.QuotedIdentifierStatus Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Trigger, TriggerName, "QUOTED IDENTIFIER")
                    bAdjust = True
                End If
                ' Only Item1 of the tuple from IsSQLEquivalent is used, as the match flag for the
                ' full header and body texts.
                If Not IsSQLEquivalent(trg.TextHeader & trg.TextBody, sTriggerHeader & sTriggerBody).Item1 Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.TypeChanged, ACCTivateAppInterfaces.DBVObjectTypes.Trigger, TriggerName, "Command")
                    bAdjust = True
                End If
                ' Any single difference rewrites both settings and the whole text together through
                ' one Alter.
                If bAdjust Then
                    With trg
                        .AnsiNullsStatus = True
                        .QuotedIdentifierStatus = True
                        .TextMode = True
                        .TextHeader = sTriggerHeader
                        .TextBody = sTriggerBody
                        .Alter()
                    End With
                End If
            End If
        Next

    End Sub
#End Region

End Class 'end Verify database class
End Namespace
