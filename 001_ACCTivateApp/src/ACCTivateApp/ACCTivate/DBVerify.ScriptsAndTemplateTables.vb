' Brings a SQL Server company database into line with a template through a Jet template read over
' OleDb, SMO and ADO.NET. It runs upgrade scripts chosen by version range, merges or wholly copies
' template tables and fills gaps in access permissions. It also creates new databases and takes
' file backups. The methods share the connection string m_DBConnect, the SMO database m_oDB and
' the progress counters m_nCurrentCount and m_nTotalCount, and they report through SendStatus and
' the StatusLog event. PopulateInitialRows relies on order: tbAccess is copied before its
' permissions, and the gaps are filled last.
Imports ACCTivate.CompanyInfo

Imports ACCTivateApp.ACCTivateAppInterfaces
Imports Microsoft.SqlServer
Imports Microsoft.SqlServer.Management
Imports Microsoft.SqlServer.Management.Smo
Imports System.Data.Sql
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Namespace ACCTivateApp.ACCTivate
Partial Public Class DBVerify
    Implements ACCTivateApp.ACCTivateAppInterfaces.IDBVerify
    Implements ACCTivateApp.ACCTivateAppInterfaces.IDBVerifyEventHookup


    ''' <summary>
    ''' Each entry is {ID, "min,max,SQL"}. The method keeps only the scripts whose version range
    ''' covers the current database version and runs them in list order on one connection. It
    ''' returns True when nothing applies or every script succeeds, and False at the first failure,
    ''' after logging the error.
    ''' </summary>
    Private Function RunScripts(Scripts As List(Of String()), PostUpgrade As Boolean) As Boolean
        If Scripts.Count = 0 Then
            Return True
        End If

        Dim InTran As Boolean
        Dim strVersion As String = GetDBVersion(m_DBConnect)

        Dim arrScripts As New List(Of ScriptDefinition)
        Dim ctScripts As Integer = 0
        For Each Script In Scripts
            ' The split limit of 3 keeps commas inside the SQL intact: "1.2.0,,UPDATE t SET a=1,
            ' b=2" gives "1.2.0", "" and "UPDATE t SET a=1, b=2".
            Dim parts() As String = Script(1).Split(New Char() {","c}, 3)
            ' An empty minimum becomes the lowest version, and an empty maximum becomes a large
            ' one, so a missing bound does not restrict the range.
            If parts(0) = "" Then parts(0) = "0.0.0"
            If parts(1) = "" Then parts(1) = "32767.32767.32767"
            ' Both bounds are inclusive. A database at 2.5.0 runs a script marked "2.0.0,2.5.0,"
            ' but skips one marked "2.5.1,,".
            If VersionCompare(parts(0), strVersion) <= 0 And _
                VersionCompare(strVersion, parts(1)) <= 0 Then
                arrScripts.Add(New ScriptDefinition With {.ID = Script(0), _
                                                          .SQL = parts(2), _
                                                          .Transaction = Script(0).EndsWith("_NT")})
                ctScripts += 1
            End If
        Next
        'Logic above eliminates scripts outside the range of postVersion,version
        If ctScripts = 0 Then
            ' Besides skipping the connection, this keeps ctScripts above zero, because it is the
            ' divisor in the progress percentage below.
            Return True
        End If

        Using cnDB As New SqlConnection(m_DBConnect)
            Dim ctScript As Integer = 0
            cnDB.Open()
            Dim oTran As SqlTransaction = Nothing
            For Each oScript In arrScripts
                ' Consecutive transactional scripts share one transaction. The first
                ' non-transactional script after them commits it before running, so a rollback can
                ' only undo the current run of flagged scripts.
                If Not InTran AndAlso oScript.Transaction Then
                    oTran = cnDB.BeginTransaction()
                    InTran = True
                ElseIf InTran AndAlso Not oScript.Transaction Then
                    oTran.Commit()
                    oTran = Nothing
                    InTran = False
                End If
                SendStatus(DBVStatusTypes.Script, DBVObjectTypes.None, oScript.ID, If(PostUpgrade, "PostUpgradeScript - ", "PreUpgradeScript - ") + oScript.SQL)
                Dim oCmd As New SqlCommand(oScript.SQL, cnDB, oTran)
                ' CommandTimeout is in seconds, so long data-conversion scripts are not cut off at
                ' the 30-second default.
                oCmd.CommandTimeout = 43200
                Try
                    oCmd.ExecuteNonQuery()
                Catch ex As Exception
                    ' Only the open transaction is rolled back. Scripts that were committed
                    ' earlier, or ran outside a transaction, stay applied.
                    If InTran Then
                        oTran.Rollback()
                    End If
                    Dim s As String = Common.GetAllExceptionMessages(ex, " --> ") + " executing " + oCmd.CommandText
                    ' The connection string goes through SanitizeConnectionString before it is
                    ' logged with the error text.
                    RaiseEvent StatusLog(DBVStatusTypes.Error, DBVObjectTypes.None, SanitizeConnectionString(m_DBConnect), s, 0)
                    Return False
                End Try
                ctScript += 1
                ' Progress is whole percent of the scripts that apply. After the 3rd of 4 scripts
                ' it reports Floor(300 / 4) = 75.
                RaiseEvent StatusLog(DBVStatusTypes.Update, DBVObjectTypes.None, "", oCmd.CommandText, CInt(Math.Floor((100 * ctScript) / ctScripts)))
            Next
            ' Commits a trailing group of transactional scripts that no non-transactional script
            ' closed.
            If InTran Then
                oTran.Commit()
            End If
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Refreshes report definitions and parameters from the template while leaving customized
    ''' reports as they are. It then removes parameters whose report no longer exists.
    ''' </summary>
    Private Sub UpdateReports(cnDB As SqlConnection, cnTemplate As OleDbConnection)
        ' With no reseed value, DBCC CHECKIDENT corrects the identity seed if it is behind the
        ' highest existing value, so inserts of new template reports do not collide.
        Using cmdReseed As New SqlCommand("DBCC CHECKIDENT (tbReportDefinition)", cnDB)
            cmdReseed.ExecuteNonQuery()
        End Using
        ' Template rows missing from the database are inserted. For matched rows, every
        ' non-identity column is overwritten unless the database row has Customized set.
        MergeTable(cnDB, cnTemplate, "tbReportDefinition", False, True, "*", "ReportID", Function(row) CBool(row("Customized")))
        MergeTable(cnDB, cnTemplate, "tbReportParameters", False, True, "*", "", Function(row) CBool(row("Customized")))
        ' Drops parameters left behind by report definitions that are no longer present.
        Using cmd As New SqlCommand("DELETE FROM tbReportParameters WHERE ReportID NOT IN (SELECT ReportID FROM tbReportDefinition)", cnDB)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Adds every missing pairing of an access row with a master permission, using the master's
    ''' default option. Existing pairings keep their option.
    ''' </summary>
    Private Sub UpdateAccessPermissions(cnDB As SqlConnection)
        If IsTableSubscriptionArticle(cnDB, "tbAccessPermission") Then Return
        ' The cross join forms all pairings, and the left join with the IS NULL test keeps only
        ' those with no row yet. With 3 access rows and 5 master permissions, 15 pairs are checked
        ' and only the absent ones are inserted.
        Dim cmd As New SqlCommand("INSERT INTO tbAccessPermission " & _
                                  "(GUIDAccess,PermissionGroup,Permission,[Option]) " & _
                                  "SELECT a.GUIDAccess,m.PermissionGroup,m.Permission,m.[Default] " & _
                                  "FROM tbAccess AS a CROSS JOIN tbAccessPermissionMaster AS m " & _
                                  "LEFT JOIN tbAccessPermission AS p " & _
                                  "ON a.GUIDAccess=p.GUIDAccess " & _
                                  "AND p.PermissionGroup=m.PermissionGroup " & _
                                  "AND p.Permission=m.Permission " & _
                                  "WHERE p.PermissionGroup IS NULL", cnDB)
        cmd.ExecuteNonQuery()
    End Sub

    '
    ' ForceUpdateColumns:
    '   "" - don't update any columns
    '   "*" - update all columns
    '   "a,b,c" - update the specified columns.
    ' 
    ' OverridePKColumn:
    '   "" - use the columns of the table's primary key index
    '   "this,that" - use the columns specified.
    Private Sub MergeTable(cnDB As SqlConnection, cnTemplate As OleDbConnection, TableName As String, Deactivate As Boolean, CountrySpecific As Boolean, _
                           Optional ByVal ForceUpdateColumns As String = "", _
                           Optional ByVal OverridePKColumn As String = "", Optional ByVal SkipIf As MergeTableComparer = Nothing)

        ' Merge-joins template rows into the live table, with both sides sorted by key. It inserts
        ' template rows the database lacks and optionally updates matched rows. Database rows that
        ' are absent from the template are left in place. When SkipIf is Nothing, matched rows are
        ' never updated.
        Dim ColFields() As String
        Dim PKFields As String
        Dim KeySelect As String = ""
        Dim GuidKey As String = ""

        ' The counter rises before the early returns, so skipped tables still advance overall
        ' progress.
        m_nCurrentCount += 1
        If IsTableSubscriptionArticle(cnDB, TableName) Then
            Return
        End If

        SendStatus(DBVStatusTypes.Step, DBVObjectTypes.Data, TableName + " rows", "")

        'Get the primary key from SMO, because Source Column properties returned from System.Data are unreliable.
        Dim pkCols As Smo.IndexedColumnCollection = Nothing
        ' The key comes from the live table's primary-key index in SMO. A table without one is not
        ' merged at all.
        For Each oIndex As Smo.Index In m_oDB.Tables(TableName).Indexes
            If oIndex.IndexKeyType = Smo.IndexKeyType.DriPrimaryKey Then
                pkCols = oIndex.IndexedColumns
            End If
        Next

        If pkCols Is Nothing Then
            Return
        End If

        If OverridePKColumn = "" Then
            ' With no override, the key is every primary-key column in index order, e.g.
            ' "[ReportID],[Seq]", which becomes the DataView sort.
            ReDim ColFields(pkCols.Count - 1)
            PKFields = ""
            For incr As Integer = 0 To pkCols.Count - 1
                ColFields(incr) = pkCols.Item(incr).Name
                PKFields = PKFields + ",[" + ColFields(incr) + "]"
            Next
            PKFields = PKFields.Substring(1)
        Else
            ' Override syntax is a comma separated list of Column names
            ColFields = OverridePKColumn.Split(","c)
            ' With an override, a uniqueidentifier primary-key column is noted so each inserted
            ' row gets a fresh Guid, rather than the template's value, while matching uses the
            ' override columns.
            For incr As Integer = 0 To pkCols.Count - 1
                If m_oDB.Tables(TableName).Columns(pkCols.Item(incr).Name).DataType.SqlDataType = SqlDataType.UniqueIdentifier Then
                    GuidKey = pkCols.Item(incr).Name
                End If
            Next
            Dim strColNames(UBound(ColFields)) As String
            For incr As Integer = 0 To UBound(strColNames)
                strColNames(incr) = "[" + ColFields(incr) + "]"
            Next
            PKFields = Join(strColNames, ",")
        End If

        If CountrySpecific Then
            ' Country-specific tables take only the template rows flagged in the template-only _US
            ' column.
            KeySelect = " WHERE [_US] <> 0"
        End If

        Dim cmdJet As New OleDbCommand("SELECT * FROM [" + TableName + "]" + KeySelect, cnTemplate)

        Dim cmdSQL As New SqlCommand

        Dim dtJet As New DataTable()
        Dim dtSQL As New DataTable()

        Using daJet As New OleDbDataAdapter(cmdJet)
            Using daSQL As New SqlDataAdapter(cmdSQL)
                daJet.Fill(dtJet)
                Dim colNames As New List(Of String)
                For Each dc As DataColumn In dtJet.Columns
                    ' Template columns starting with "_" are template metadata. They are excluded
                    ' from the live SELECT and are never copied.
                    If Not dc.ColumnName.StartsWith("_") Then
                        colNames.Add("[" + dc.ColumnName + "]")
                    End If
                Next
                Dim ColsSQL As String = Join(colNames.ToArray, ",")

                ' The live query selects only the template's columns, so live-only columns are
                ' neither read nor written by the merge.
                cmdSQL.CommandText = "SELECT " + ColsSQL + " FROM [" + TableName + "]"
                cmdSQL.Connection = cnDB
                ' FillSchema brings in the primary key and identity flags, which SqlCommandBuilder
                ' needs to generate UPDATE and INSERT commands and which the AutoIncrement checks
                ' below rely on.
                daSQL.FillSchema(dtSQL, SchemaType.Source)
                daSQL.Fill(dtSQL)
                Using cbSQL As New SqlCommandBuilder(daSQL)
                    Dim list() As String = {}
                    ' "*" means every non-identity column of the live table. Otherwise the listed
                    ' names are used, and "" gives no columns.
                    If ForceUpdateColumns = "*" Then
                        Dim l As New List(Of String)
                        For col As Integer = 0 To dtSQL.Columns.Count - 1
                            If Not dtSQL.Columns(col).AutoIncrement Then l.Add(dtSQL.Columns(col).ColumnName)
                            list = l.ToArray()
                        Next
                    Else
                        list = ForceUpdateColumns.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    End If

                    ' Both views are sorted on the same key, so one forward pass over each pairs
                    ' rows like a sorted merge.
                    Using dvJet As New DataView(dtJet, "", PKFields, DataViewRowState.CurrentRows)
                        Using dvSQL As New DataView(dtSQL, "", PKFields, DataViewRowState.CurrentRows)
                            Dim rxJet As Integer = 0, rxSQL As Integer = 0
                            Dim rJet As DataRowView, rSQL As DataRowView = Nothing
                            ' Worked case: template keys 1,2,4 and live keys 1,3,4. 1=1 matches.
                            ' 2<3 inserts 2. 4>3 advances live. 4=4 matches.
                            Do Until rxJet = dvJet.Count
                                rJet = dvJet.Item(rxJet)
                                ' Once the live rows run out, Comp is forced to 1, so every
                                ' remaining template row is inserted.
                                Dim SkipRow As Boolean = rxSQL >= dvSQL.Count
                                Dim Comp As Integer
                                If Not SkipRow Then
                                    rSQL = dvSQL.Item(rxSQL)
                                    Dim Key As String
                                    For Each Key In ColFields
                                        ' A null live key counts as smaller, so that live row is
                                        ' passed over and never matched.
                                        If IsDBNull(rSQL(Key)) Then
                                            Comp = -1
                                        ElseIf TypeOf rSQL(Key) Is Guid Then
                                            Comp = CType(rSQL(Key), Guid).CompareTo(CType(rJet(Key), Guid))
                                        ElseIf TypeOf rSQL(Key) Is String Then
                                            ' Text keys compare without case and without trailing
                                            ' spaces, so "ABC " and "abc" match.
                                            Comp = String.Compare(CStr(rSQL(Key)).TrimEnd(), CStr(rJet(Key)).TrimEnd(), True)
                                        Else
                                            Dim SqlKeyValue As Integer = CType(rSQL(Key), Integer)
                                            Dim JetKeyValue As Integer = CType(rJet(Key), Integer)
                                            ' Other key types are read as Integer, and the sign of
                                            ' the difference gives the order.
                                            Comp = Math.Sign(SqlKeyValue - JetKeyValue)
                                        End If
                                        If Comp <> 0 Then Exit For
                                    Next
                                Else
                                    Comp = 1
                                    rSQL = Nothing
                                End If
                                Select Case Comp
                                    Case Is < 0
                                        ' A live row absent from the template is left untouched
                                        ' and skipped.
                                        rxSQL += 1
                                    Case Is > 0
                                        Dim cons As String = ""
                                        For Each pk As String In ColFields
                                            cons += "|" + rJet(pk).ToString()
                                        Next
                                        cons = cons.Substring(1)
                                        ' The status key joins the key values with "|". Keys 7 and
                                        ' 2 show as "7|2".
                                        SendStatus(DBVStatusTypes.Insert, DBVObjectTypes.Record, cons, "")
                                        Dim newr As DataRowView = dvSQL.AddNew()
                                        For Each oCol As DataColumn In dtJet.Columns
                                            Dim sColName As String = oCol.ColumnName
                                            If Not sColName.StartsWith("_") AndAlso _
                                                Not dtSQL.Columns(sColName).AutoIncrement _
                                            Then
                                                ' A template Boolean going into a non-Boolean live
                                                ' column is stored as 1 or 0.
                                                If oCol.DataType.Equals(GetType(Boolean)) AndAlso _
                                                    Not dtSQL.Columns(sColName).DataType.Equals(GetType(Boolean)) Then
                                                    newr.Item(sColName) = If(CBool(rJet(sColName)), 1, 0)
                                                Else
                                                    newr.Item(sColName) = rJet(sColName)
                                                End If
                                            End If
                                        Next
                                        If GuidKey <> "" Then
                                            newr(GuidKey) = Guid.NewGuid()
                                        End If
                                        ' When Deactivate is set, newly inserted template rows
                                        ' start inactive, so the table must have an Active column.
                                        If Deactivate Then
                                            newr("Active") = False
                                        End If
                                        newr.EndEdit()
                                        rxJet += 1
                                    Case Is = 0
                                        ' The comparer receives the live row, and a True result
                                        ' protects it from being overwritten.
                                        If SkipIf IsNot Nothing AndAlso Not SkipIf(rSQL) Then
                                            For Each Column In list
                                                Dim dc As DataColumn = dtJet.Columns(Column)
                                                If dc.DataType.Equals(GetType(Boolean)) AndAlso _
                                                    Not dtSQL.Columns(Column).DataType.Equals(GetType(Boolean)) Then
                                                    rSQL(Column) = If(CBool(rJet(Column)), 1, 0)
                                                Else
                                                    rSQL(Column) = rJet(Column)
                                                End If
                                            Next
                                            ' EndEdit is needed only when columns were assigned.
                                            ' With an empty list the row stays unchanged.
                                            If list.Length > 0 Then
                                                rSQL.EndEdit()
                                            End If
                                        End If
                                        rxSQL += 1
                                        rxJet += 1
                                End Select
                            Loop
                            ' Sends all collected inserts and updates to SQL Server in one adapter
                            ' update, using the builder's commands.
                            daSQL.Update(dtSQL)
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Replaces the table's contents wholesale with the template rows. It copies only columns that
    ''' are not template-only, are known for this table in m_dtTables, and are not identity.
    ''' </summary>
    Private Sub CopyTable(cnDB As SqlConnection, cnTemplate As OleDbConnection, TableName As String, CountrySpecific As Boolean)
        Dim KeySelect As String = ""
        m_nCurrentCount += 1
        If IsTableSubscriptionArticle(cnDB, TableName) Then
            Return
        End If

        SendStatus(DBVStatusTypes.Step, DBVObjectTypes.Data, TableName + " rows", "")

        If CountrySpecific Then
            KeySelect = " WHERE [_US] <> 0"
        End If
        ' TRUNCATE removes all rows and also resets any identity seed before the template rows go
        ' in.
        Dim DeleteCmd As New SqlCommand("TRUNCATE TABLE [" + TableName + "]", cnDB)
        DeleteCmd.ExecuteNonQuery()

        Dim SelectCmd As New OleDbCommand("SELECT * FROM [" + TableName + "]" + KeySelect, cnTemplate)
        Dim dt As DataTable
        ' Only the reader's schema table is used here. It supplies each template column's name,
        ' .NET type and size for the INSERT parameters.
        Using rdrJet As OleDbDataReader = SelectCmd.ExecuteReader()
            dt = rdrJet.GetSchemaTable()
        End Using
        Dim sbColList As New StringBuilder
        Dim sbParamList As New StringBuilder
        Dim idx As Integer = 0
        Dim InsertCmd As New SqlCommand
        For Each r As DataRow In dt.Rows
            'ColumnName
            Dim colName As String = CStr(r("ColumnName"))
            If Not colName.StartsWith("_") Then
                ' Template columns with no entry for this table in m_dtTables are skipped, so the
                ' INSERT names only columns listed there.
                Dim MyRows() As DataRow = m_dtTables.Select(String.Format("Name='{0}' AND ColumnName='{1}'", TableName, colName))
                If MyRows.Length = 0 Then Continue For
                Dim MyRow = MyRows(0)
                If CStr(MyRow.Item("ColumnType")) <> "identity" Then
                    sbColList.AppendFormat(",[{0}]", colName)
                    ' Parameters are numbered by included column only, e.g. @p0, @p1, so skipped
                    ' columns leave no gaps.
                    sbParamList.AppendFormat(",@p{0}", idx)
                    'ColumnSize
                    'DataType
                    With InsertCmd.Parameters.Add(String.Format("@p{0}", idx), NETTypeToSqlDbType(CType(r("DataType"), Type)))
                        .Direction = ParameterDirection.Input
                        If .SqlDbType = SqlDbType.NVarChar Then
                            ' Only string columns get a size, taken from the template's
                            ' ColumnSize.
                            .Size = CInt(r("ColumnSize"))
                        End If
                        .SourceColumn = colName
                    End With
                    idx += 1
                End If
            End If
        Next

        ' ToString(1, Length - 1) drops the leading comma that each AppendFormat added.
        InsertCmd.CommandText = "INSERT INTO [" + TableName + "] (" _
            + sbColList.ToString(1, sbColList.Length - 1) _
            + ") VALUES(" _
            + sbParamList.ToString(1, sbParamList.Length - 1) + ")"
        InsertCmd.Connection = cnDB

        Using da As New OleDbDataAdapter(SelectCmd)
            Using dua As New SqlDataAdapter()
                ' With AcceptChangesDuringFill off, the filled rows stay in the Added state, so
                ' Update runs the INSERT command once for every template row.
                da.AcceptChangesDuringFill = False
                dua.InsertCommand = InsertCmd
                Dim dtTable As New DataTable()
                da.Fill(dtTable)
                dua.Update(dtTable)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Maps the .NET types the template reader reports to parameter types. Strings become NVarChar.
    ''' Any type not listed, such as DateTime, throws.
    ''' </summary>
    Private Function NETTypeToSqlDbType(NetType As Type) As SqlDbType
        If NetType.Equals(GetType(String)) Then
            Return SqlDbType.NVarChar
        ElseIf NetType.Equals(GetType(Boolean)) Then
            Return SqlDbType.Bit
        ElseIf NetType.Equals(GetType(Decimal)) Then
            Return SqlDbType.Decimal
        ElseIf NetType.Equals(GetType(Integer)) Then
            Return SqlDbType.Int
        ElseIf NetType.Equals(GetType(Guid)) Then
            Return SqlDbType.UniqueIdentifier
        ElseIf NetType.Equals(GetType(Short)) Then
            Return SqlDbType.SmallInt
        ElseIf NetType.Equals(GetType(Single)) Then
            Return SqlDbType.Real
        ElseIf NetType.Equals(GetType(Double)) Then
            Return SqlDbType.Float
        Else
            Throw New ACCTivateException("Unknown conversion for type " + NetType.ToString)
        End If
    End Function

    ' Return the value that follows k1= (or, failing that, k2=) in the connection string s,
    ' up to the next semicolon. If neither key is found, "" is returned.
    Private Function GetCSValue(s As String, k1 As String, k2 As String) As String
        Dim res As String = ""
        If Not TryGetCSValue(s, k1, res) Then
            TryGetCSValue(s, k2, res)
        End If
        Return res
    End Function

    Private Function TryGetCSValue(s As String, k As String, ByRef res As String) As Boolean
        ' InStr is 1-based and CompareMethod.Text makes the key match ignore case. It returns 0
        ' when the key is absent.
        Dim p As Integer = InStr(1, s, k + "=", CompareMethod.Text)
        If p = 0 Then
            res = ""
            Return False
        Else
            ' For s = "Server=A;Database=B" and k = "Database", the key starts at 10, and p moves
            ' past "Database=" to 19.
            p += Len(k) + 1
            Dim p2 As Integer = InStr(p, s, ";", CompareMethod.Text)
            If p2 = 0 Then
                ' With no following semicolon the value runs to the end, so the example gives "B".
                res = Mid(s, p)
            Else
                res = Mid(s, p, p2 - p)
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds a new database through SMO with one primary data file and fixed options. Any failure
    ''' is rethrown as an ACCTivateException carrying all nested messages.
    ''' </summary>
    Public Sub CreateSQLDatabase(ServerID As String, Database As String, DataDir As String, Collation As String) Implements IDBVerify.CreateSQLDatabase

        Dim svr As Smo.Server = GetSmoServer(ServerID)

        Try
            Dim db As New Smo.Database(svr, Database)
            If DataDir = "" Then
                ' With no DataDir, the new file goes into the directory holding the master
                ' database's first primary file.
                Dim masterFilePath As String = svr.Databases("master").FileGroups("PRIMARY").Files(0).FileName
                DataDir = IO.Path.GetDirectoryName(masterFilePath)
            End If
            db.FileGroups.Add(New Smo.FileGroup(db, "PRIMARY"))
            ' The data file is named after the database plus "_Data.mdf" and grows by 10 percent
            ' at a time.
            Dim dfData As New Smo.DataFile(db.FileGroups.Item("PRIMARY"), Database, IO.Path.Combine(DataDir, Database + "_Data.mdf"))
            With dfData
                .GrowthType = Smo.FileGrowthType.Percent
                .Growth = 10
            End With
            db.FileGroups.Item("PRIMARY").Files.Add(dfData)

            If Collation <> "" Then
                db.Collation = Collation
            End If

            ' The simple recovery model, ANSI nulls and read-committed snapshot are set on every
            ' database created here.
            db.RecoveryModel = Smo.RecoveryModel.Simple
            db.AnsiNullsEnabled = True
            db.IsReadCommittedSnapshotOn = True
            db.Create()

        Catch x As Exception
            Throw New ACCTivateException(Common.GetAllExceptionMessages(x, " --> "), x.InnerException)
        End Try

    End Sub

    Public Sub PopulateInitialRows() Implements IDBVerify.PopulateInitialRows
        ' The template connection string is the Jet provider prefix followed by the template's
        ' full path under m_DataPath.
        Dim cnTemplate As String = JetProvider + IO.Path.Combine(m_DataPath, JetTemplateName)

        Using cnSQL As New SqlConnection(m_DBConnect)
            Using cnJet As New OleDbConnection(cnTemplate)
                cnSQL.Open()
                cnJet.Open()
                'after merge, only update access and access permissions
                'not thought to maintain company specific roles.
                If m_nTotalCount > 0 Then
                    m_nTotalCount += 2 ' two tasks: Access and AccessPermissions
                End If

                ' CopyTable truncates first, so the template's access rows replace any existing
                ' ones.
                CopyTable(cnSQL, cnJet, "tbAccess", False)
                ' The template's users log on with the passwords it holds, stored as their hashes.
                HashUserPasswords(cnSQL)
                ' Permissions are copied after tbAccess, and UpdateAccessPermissions runs last so
                ' that every copied access row gains any master permission the template lacked.
                CopyTable(cnSQL, cnJet, "tbAccessPermission", False)
                UpdateAccessPermissions(cnSQL)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Backs up the company database to a file through SMO. BackupDir and BackupFile are ByRef, so
    ''' the caller gets back the defaults and the final path. When appending to a file that already
    ''' holds many backup sets, it may ask the user to rename the file first.
    ''' </summary>
    Public Sub BackupSQLDatabase(ByRef BackupDir As String, ByRef BackupFile As String, BackupDesc As String, Overwrite As Boolean, Optional MaxSets As Integer = -1)
        Dim svr As Smo.Server
        If BackupDir = "" Then
            BackupDir = GetStandardBackupDir()
        End If
        If BackupFile.IsEmpty() Then
            ' The default file name is the company database name plus ".bkf".
            BackupFile = m_CII.ACCTivateDatabaseName & ".bkf"
        End If
        If Overwrite.IsFalse() Then
            ' Takes the Data Source value and drops any "\instance" part. "MYPC\SQLEXPRESS"
            ' becomes "MYPC" for the local check.
            Dim dataSource As String = m_DBConnect.SplitAt("Data Source=").RightHalf.SplitAt(";").LeftHalf.SplitAt("\").LeftHalf
            Dim isLocal As Boolean = dataSource.IsIn(My.Computer.Name, "(local)", "localhost", ".")
            If Not BackupFile.Contains(IO.Path.DirectorySeparatorChar) Then
                ' This joins with BackupDir; the later
                ' Path.Combine returns an already rooted BackupFile unchanged.
                BackupFile = IO.Path.Combine(BackupDir, BackupFile)
            End If
            ' On a remote server the file cannot be checked from here, so the set count is always
            ' queried. On a local server it is queried only when the file exists.
            If Not isLocal OrElse IO.File.Exists(BackupFile) Then
                Dim response As DialogResult = DialogResult.No
                Dim position As Integer
                Try
                    position = GetMaxPosition(BackupFile)
                    ' A negative MaxSets means the default limit of 10 sets.
                    If MaxSets < 0 Then MaxSets = 10
                    If position >= MaxSets Then
                        Dim dialogMessage As String = "SQL Server Backup files allow more than one 'Backup Set' within the same file.{0}{0}" _
                                                    + "This Backup File contains {1} Backup Sets.{0}{0}" _
                                                    + "We recommend that the existing Backup File be renamed so that a new file can be created.{0}{0}"
                        If isLocal Then
                            dialogMessage = dialogMessage.FormatWith(vbCrLf, position).ConcatThis("Would you like to rename the existing file and start a new Backup File?")
                            response = MessageBox.Show(dialogMessage.FormatWith(vbCrLf, position), "Backup Company Data", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                        Else
                            dialogMessage = dialogMessage.FormatWith(vbCrLf, position).ConcatThis("Please have the appropriate person rename {0} on the server as soon as possible.".FormatWith(BackupFile.SplitAt("\", True).RightHalf.QuotedText))
                            response = MessageBox.Show(dialogMessage.FormatWith(vbCrLf, position), "Backup Company Data", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                            ' OK on the remote prompt continues with an append, just like No
                            ' locally.
                            If response = DialogResult.OK Then response = DialogResult.No
                        End If
                    End If
                Catch ex As Exception
                    'A failure here is not fatal; the backup goes on.
                End Try
                ' Yes is reachable only on a local server. It renames the existing file before
                ' backing up, while No appends to it.
                Select Case response
                    Case DialogResult.Yes
                        Dim append As Integer = 0
                        Dim fi As New IO.FileInfo(BackupFile)
                        ' The new name adds the file's last-write time, e.g. "Co_<time>.bkf".
                        ' Spaces in the time become underscores.
                        Dim newName As String = "{0}_{1}{2}".FormatWith(IO.Path.Combine(fi.DirectoryName, IO.Path.GetFileNameWithoutExtension(BackupFile)), _
                                                                        fi.LastWriteTime.AsSortableString.Replace(" ", "_"), _
                                                                        fi.Extension)
                        While IO.File.Exists(newName)
                            append += 1
                            ' If that name is taken, a 3-digit counter is added (_001, _002, ...),
                            ' stopping at 999.
                            newName = "{0}_{1}_{2:D3}{3}".FormatWith(IO.Path.Combine(fi.DirectoryName, IO.Path.GetFileNameWithoutExtension(BackupFile)), _
                                                                           fi.LastWriteTime.AsSortableString.Replace(" ", "_"), _
                                                                           append, _
                                                                           fi.Extension)
                            If append = 999 Then Exit While
                        End While
                        IO.File.Move(BackupFile, newName)
                    Case DialogResult.No
                    Case Else
                        ' Cancel, or closing the dialog, aborts the backup with an exception.
                        Throw New Exception("Backup cancelled.")
                End Select
            End If
        End If
        svr = GetSmoServer()

        ' A statement timeout of 0 removes the time limit, so large backups are not cut off.
        svr.ConnectionContext.StatementTimeout = 0
        ' m_oBackup holds the running backup only for the duration of SqlBackup and is cleared
        ' afterwards.
        m_oBackup = New Smo.Backup
        With m_oBackup
            .Database = m_CII.ACCTivateDatabaseName
            m_strBackupDatabase = m_CII.ACCTivateDatabaseName
            BackupFile = IO.Path.Combine(BackupDir, BackupFile)
            .Devices.AddDevice(BackupFile, Smo.DeviceType.File)
            ' Overwrite starts a fresh media set that replaces the file's existing sets. Without
            ' it, a new set is appended.
            .FormatMedia = Overwrite
            .Initialize = Overwrite
            .SkipTapeHeader = Overwrite
            .BackupSetDescription = BackupDesc
            ' Progress notifications are raised every 5 percent of the backup.
            .PercentCompleteNotification = 5
            .Action = Smo.BackupActionType.Database
            .SqlBackup(svr)
        End With
        m_oBackup = Nothing

    End Sub

End Class

End Namespace
