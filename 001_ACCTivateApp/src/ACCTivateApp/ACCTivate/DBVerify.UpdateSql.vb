' Updates a SQL Server database to match a template INI file and records the upgrade as a new
' version row. UpdateSQL first adjusts database options through SMO. It then parses the template's
' table, index, trigger, view and stored-procedure sections into the m_dt* DataTables, which the
' verification methods called later read. It handles assembly registration and renumbers duplicate
' order numbers, runs pre-upgrade scripts, and walks the template tables to create or verify them
' before verifying views and procedures. On one SqlConnection it then copies reference tables over
' OLE DB, runs post-upgrade scripts and housekeeping, and inserts the version row. An empty
' m_CompanyID marks the creation path, which skips every company-only step.
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports MobileBusinessLogic

Namespace ACCTivateApp.ACCTivate

Partial Public Class DBVerify
    Implements IDBVerify, IDBVerifyEventHookup

    ''' <summary>
    ''' DBVersion is ByRef: the caller gets back the new template version once the version row has
    ''' been written. Any exception leaves it unchanged, or holding the previous version if the
    ''' failure comes after GetDBVersion.
    ''' </summary>
    Private Sub UpdateSQL(ByRef DBVersion As String, ByVal RelinkVELVATRAViews As Boolean)

        Dim oTables As Microsoft.SqlServer.Management.Smo.TableCollection
        Dim oTable As Microsoft.SqlServer.Management.Smo.Table
        Dim strOriginalDBName As String
        Dim lstTableNames As New List(Of String)
        Dim dr As DataRow, dr2 As DataRow, drTR As DataRow
        Dim bCreateCompany As Boolean
        Dim strSectionName As String, strINISectionKey As String, strViewSQL As String
        Dim nColumnSequence As Integer, nColumnLength As Integer
        Dim strValues() As String, strIndexText() As String, strFields() As String, strIncludedFields() As String

        ' Stays 0 unless duplicate orders are renumbered below. A non-zero value triggers the
        ' summary warning near the end.
        Dim OrderNumberUpdateCount As Integer

        bCreateCompany = (m_CompanyID = "")


        '***** Create any missing SQL objects *****

        strOriginalDBName = m_oDB.Name : oTables = m_oDB.Tables

        'Check DB compatibility level
        If m_oDB.CompatibilityLevel < Microsoft.SqlServer.Management.Smo.CompatibilityLevel.Version90 Then
            SendStatus(DBVStatusTypes.Info, DBVObjectTypes.Database, strOriginalDBName, "Changing " & strOriginalDBName & " compatibility level from " & m_oDB.CompatibilityLevel.ToString & " to " & Microsoft.SqlServer.Management.Smo.CompatibilityLevel.Version90.ToString)
            m_oDB.CompatibilityLevel = Microsoft.SqlServer.Management.Smo.CompatibilityLevel.Version90
            m_oDB.Alter()
        End If

        If m_oDB.AnsiNullsEnabled = False Then
            SendStatus(DBVStatusTypes.Info, DBVObjectTypes.Database, strOriginalDBName, "Enabling ANSI NULLS option on " & strOriginalDBName)
            m_oDB.AnsiNullsEnabled = True
            m_oDB.Alter()
        End If

        If m_oDB.AutoClose = True Then
            SendStatus(DBVStatusTypes.Info, DBVObjectTypes.Database, strOriginalDBName, "Disabling AUTO_CLOSE option on " & strOriginalDBName)
            m_oDB.AutoClose = False
            m_oDB.Alter()
        End If

        'Setup datatable column structures
        'Table structure
        m_dtTables = New DataTable()
        ' Each template column becomes one row, keyed by table name and its position in the
        ' template section. Sequence restarts at 0 for every table, so column order is preserved
        ' per table.
        With m_dtTables.Columns
            .Add("Sequence", GetType(Integer))
            .Add("Name", GetType(String))
            .Add("ColumnName", GetType(String))
            .Add("ColumnType", GetType(String))
            .Add("ColumnLength", GetType(Integer))
            .Add("AllowNulls", GetType(Boolean))
            .Add("DRIDefault", GetType(String))
        End With
        'Index structure
        m_dtIndexes = New DataTable()
        m_dtIndexColumns = New DataTable()
        ' Index definitions and their columns are kept in two tables joined on TableName plus
        ' IndexName. An index row with no key columns is still stored.
        With m_dtIndexes.Columns
            .Add("TableName", GetType(String))
            .Add("IndexName", GetType(String))
            .Add("PrimaryKey", GetType(Boolean))
            .Add("Unique", GetType(Boolean))
        End With
        ' Included defaults to False, so key-column rows only need the three name fields set. Only
        ' INCLUDE columns set it to True.
        With m_dtIndexColumns.Columns
            .Add("TableName", GetType(String))
            .Add("IndexName", GetType(String))
            .Add("ColumnName", GetType(String))
            .Add("Included", GetType(Boolean)).DefaultValue = False
        End With
        m_dtTriggers = New DataTable()
        With m_dtTriggers.Columns
            .Add("TableName", GetType(String))
            .Add("TriggerName", GetType(String))
            .Add("SQL", GetType(String))
        End With

        '(re-)Load database template
        m_TemplateINI = ApplicationConfiguration.LoadINItoDictionary(m_TemplatePath)

        'Read tables from INI into DataTable
        If m_TemplateINI.ContainsKey("[Tables]") Then
            ' Each [Tables] entry names a table in its second field. The name is also collected
            ' into lstTableNames, which drives the verification loop and the progress total.
            For Each lstSectionLine In m_TemplateINI("[Tables]")
                'Get table name
                strSectionName = lstSectionLine(1) : lstTableNames.Add(strSectionName)
                'Get table structure
                strINISectionKey = String.Format("[T:{0}]", strSectionName)
                If m_TemplateINI.ContainsKey(strINISectionKey) Then
                    nColumnSequence = 0
                    ' Column order in the INI section defines Sequence. A table listed without a
                    ' [T:name] section still goes into lstTableNames.
                    For Each lstValue In m_TemplateINI(strINISectionKey)
                        'Column definitions contain: Name, Type and length, F (for not null) or null, Default value/collation
                        'e.g. CustomerID,Varchar(6),Not Null
                        'e.g. CustomerName,Varchar(46),Not Null
                        'e.g. Zip,Varchar(5),null
                        strValues = lstValue(1).Split(",")
                        ' The value part must have at least four comma-separated fields, or
                        ' indexing strValues(3) throws. For example, "varchar,6,null," yields type
                        ' varchar, length 6, nulls allowed and an empty default.
                        dr = m_dtTables.NewRow()
                        dr.Item("Sequence") = nColumnSequence : dr.Item("Name") = strSectionName
                        dr.Item("ColumnName") = lstValue(0) : dr.Item("ColumnType") = strValues(0)
                        ' A non-numeric or empty length leaves nColumnLength at 0 rather than
                        ' failing, because TryParse is used and the variable is reset on each row.
                        nColumnLength = 0 : Integer.TryParse(strValues(1), nColumnLength) : dr.Item("ColumnLength") = nColumnLength
                        ' Any third field other than "null" in any casing, such as "Not Null",
                        ' means the column is not nullable.
                        dr.Item("AllowNulls") = strValues(2).Equals("null", StringComparison.InvariantCultureIgnoreCase)
                        dr.Item("DRIDefault") = strValues(3)
                        m_dtTables.Rows.Add(dr)
                        nColumnSequence += 1
                    Next
                End If

                'Read indexes from INI into DataTable
                strINISectionKey = String.Format("[I:{0}]", strSectionName)
                If m_TemplateINI.ContainsKey(strINISectionKey) Then
                    For Each lstFields In m_TemplateINI(strINISectionKey)
                        'First have to look for INCLUDE keyword (if any...)
                        strIndexText = Split(lstFields(1), ";INCLUDE:")
                        ' Forces the array to exactly two elements. With no ";INCLUDE:" marker,
                        ' element 1 becomes Nothing, and VB's Split then returns a single empty
                        ' string. Text after a second marker is dropped.
                        ReDim Preserve strIndexText(1)
                        ' The first token is the index kind and the rest are key columns. For
                        ' example, "PRIMARY,CustomerID;INCLUDE:Name,Zip" gives kind PRIMARY, key
                        ' CustomerID and included Name and Zip.
                        strFields = strIndexText(0).Split(",") 'Splits risk of enumerating multiple KEY fields
                        'Second pass to find "Included column" fields
                        strIncludedFields = Split(strIndexText(1), ",")

                        dr = m_dtIndexes.NewRow()
                        dr.Item("TableName") = strSectionName
                        dr.Item("IndexName") = lstFields(0)
                        ' PrimaryKey and Unique are set independently here, so a PRIMARY table
                        ' index is recorded with Unique = False. The view-index code below instead
                        ' sets Unique for primary keys too.
                        dr.Item("PrimaryKey") = strFields(0).Equals("PRIMARY", StringComparison.InvariantCultureIgnoreCase)
                        dr.Item("Unique") = strFields(0).Equals("UNIQUE", StringComparison.InvariantCultureIgnoreCase)
                        m_dtIndexes.Rows.Add(dr)

                        ' Starts at 1 because element 0 holds the PRIMARY/UNIQUE kind token, not a
                        ' column.
                        For i = 1 To strFields.Length - 1
                            dr2 = m_dtIndexColumns.NewRow
                            dr2("TableName") = strSectionName
                            dr2("IndexName") = lstFields(0)
                            dr2("ColumnName") = strFields(i)
                            m_dtIndexColumns.Rows.Add(dr2)
                        Next
                        'Generate a row for each 'Included' column in the index
                        If strIncludedFields(0) <> "" Then
                            ' Reached only when an INCLUDE list exists, because the empty-string
                            ' check filters out the single "" element produced when there is no
                            ' INCLUDE part.
                            For i = 0 To strIncludedFields.Length - 1
                                dr2 = m_dtIndexColumns.NewRow
                                dr2("TableName") = strSectionName
                                dr2("IndexName") = lstFields(0)
                                dr2("ColumnName") = strIncludedFields(i)
                                dr2("Included") = True
                                m_dtIndexColumns.Rows.Add(dr2)
                            Next
                        End If

                    Next
                End If

                'Read triggers
                strINISectionKey = String.Format("[TR:{0}]", strSectionName)
                ' Trigger entries hold the trigger name as key and the SQL text as value. Only the
                ' name is trimmed; the SQL is stored as read.
                If m_TemplateINI.ContainsKey(strINISectionKey) Then
                    For Each lstFields In m_TemplateINI(strINISectionKey)
                        drTR = m_dtTriggers.NewRow()
                        drTR.Item("TableName") = strSectionName
                        ' Trimming the name keeps later name comparisons from failing on stray
                        ' spaces around the INI key.
                        drTR.Item("TriggerName") = lstFields(0).Trim
                        drTR.Item("SQL") = lstFields(1)
                        m_dtTriggers.Rows.Add(drTR)
                    Next
                End If
            Next
        End If


        'Setup datatable column structures
        'Views index structure
        m_dtViews = New DataTable()
        ' Views are not grouped under a per-view section. Each [Views] line carries the view name
        ' and its full SQL.
        With m_dtViews.Columns
            .Add("ViewName", GetType(String))
            .Add("SQL", GetType(String))
        End With

        ' Mirrors the table index structures, keyed by ViewName instead of TableName, for views
        ' that can be indexed.
        m_dtViewIndexes = New DataTable()
        With m_dtViewIndexes.Columns
            .Add("ViewName", GetType(String))
            .Add("IndexName", GetType(String))
            .Add("PrimaryKey", GetType(Boolean))
            .Add("Unique", GetType(Boolean))
        End With
        m_dtViewIndexColumns = New DataTable()
        With m_dtViewIndexColumns.Columns
            .Add("ViewName", GetType(String))
            .Add("IndexName", GetType(String))
            .Add("ColumnName", GetType(String))
            ' Key columns default to not included, exactly as for table indexes.
            .Add("Included", GetType(Boolean)).DefaultValue = False
        End With

        'Read views from INI into DataTable
        If m_TemplateINI.ContainsKey("[Views]") Then
            'Get view name
            For Each lstSectionLine In m_TemplateINI("[Views]")
                ' Every view line produces a row, whether or not it has indexes.
                dr = m_dtViews.NewRow()
                ' The name is trimmed but the SQL is kept verbatim, because its leading text is
                ' tested next.
                strSectionName = lstSectionLine(0).Trim : strViewSQL = lstSectionLine(1)
                dr.Item("ViewName") = strSectionName : dr.Item("SQL") = strViewSQL
                m_dtViews.Rows.Add(dr)

                'Read view indexes from INI into DataTable
                If strViewSQL.StartsWith("WITH SCHEMABINDING ") Then
                    ' Index sections are read only for views whose SQL begins with "WITH
                    ' SCHEMABINDING " (case-sensitive, trailing space included). An [IV:name]
                    ' section for any other view is ignored.
                    strINISectionKey = String.Format("[IV:{0}]", strSectionName)
                    If m_TemplateINI.ContainsKey(strINISectionKey) Then
                        For Each lstFields In m_TemplateINI(strINISectionKey)
                            'First have to look for INCLUDE keyword (if any...)
                            strIndexText = Split(lstFields(1), ";INCLUDE:")
                            ' Same two-element padding as for table indexes, so strIndexText(1) is
                            ' always readable.
                            ReDim Preserve strIndexText(1)
                            strFields = strIndexText(0).Split(",") 'Splits risk of enumerating multiple KEY fields
                            'Second pass to find "Included column" fields
                            strIncludedFields = Split(strIndexText(1), ",")

                            dr = m_dtViewIndexes.NewRow()
                            dr.Item("ViewName") = strSectionName
                            dr.Item("IndexName") = lstFields(0)
                            dr.Item("PrimaryKey") = strFields(0).Equals("PRIMARY", StringComparison.InvariantCultureIgnoreCase)
                            ' Reads back the PrimaryKey value just stored in the row, so a PRIMARY
                            ' view index is also marked Unique.
                            dr.Item("Unique") = dr.Field(Of Boolean)("PrimaryKey") _
                                OrElse strFields(0).Equals("UNIQUE", StringComparison.InvariantCultureIgnoreCase)

                            m_dtViewIndexes.Rows.Add(dr)

                            ' Key columns start after the kind token at element 0.
                            For i = 1 To strFields.Length - 1
                                dr2 = m_dtViewIndexColumns.NewRow
                                dr2("ViewName") = strSectionName
                                dr2("IndexName") = lstFields(0)
                                dr2("ColumnName") = strFields(i)
                                m_dtViewIndexColumns.Rows.Add(dr2)
                            Next

                            'Generate a row for each 'Included' column in the index
                            If strIncludedFields(0) <> "" Then
                                ' Skipped when the padded INCLUDE part produced only an empty
                                ' string.
                                For i = 0 To strIncludedFields.Length - 1
                                    dr2 = m_dtViewIndexColumns.NewRow
                                    dr2("ViewName") = strSectionName
                                    dr2("IndexName") = lstFields(0)
                                    dr2("ColumnName") = strIncludedFields(i)
                                    dr2("Included") = True
                                    m_dtViewIndexColumns.Rows.Add(dr2)
                                Next
                            End If

                        Next
                    End If
                End If
            Next
        End If

        'Setup datatable column structures
        'Stored procedures
        m_dtStoredProcs = New DataTable()
        ' Each stored procedure is one name/SQL pair from the [Stored Procedures] section, with
        ' the name trimmed.
        With m_dtStoredProcs.Columns
            .Add("SPName", GetType(String))
            .Add("SQL", GetType(String))
        End With

        'Read stored procedures into DataTable
        If m_TemplateINI.ContainsKey("[Stored Procedures]") Then
            For Each lstSectionLine In m_TemplateINI("[Stored Procedures]")
                dr = m_dtStoredProcs.NewRow()
                ' The first field is the procedure name and the second is its full SQL text.
                dr.Item("SPName") = lstSectionLine(0).Trim : dr.Item("SQL") = lstSectionLine(1)
                m_dtStoredProcs.Rows.Add(dr)
            Next
        End If

        'See if we need special handling of (multi-company) Auth company's dependencies on DLL functions
        GetSchemaBoundViewDependencies()

        '*** Begin SQL Server DLL installation. It is critical that we have functions here that depend on the DLL
        If bCreateCompany AndAlso (m_ApplicationConfig.HostedMachineGUID Is Nothing) Then
            ' Read before the Try so the restart message can name the server instance.
            Dim strSQLServerName As String = m_ApplicationConfig.GetMasterDBSQLServerName()

            ' Runs only when creating a database and HostedMachineGUID is Nothing. The company
            ' branch below handles existing databases.
            Try
                'Note: Always do this, this step determines if it needs to uninstall/reinstall
                RegisterSQLAssembly(True)


            Catch ex As Exception
                ' The full exception chain is logged before it is translated or rethrown, so the
                ' details survive either path.
                ErrorLog.MsgLog(m_ApplicationConfig, "Error registering Acctivate SQL function assembly: " & Common.GetAllExceptionMessages(ex, " --> "), Nothing, "")
                ' These two message fragments are turned into a restart request for the user. Any
                ' other error is rethrown with Throw, which keeps the original stack trace.
                If ex.Message.Contains("This functionality requires .NET Framework 3.5") OrElse ex.Message.Contains("restart the server") Then
                    Throw New ACCTivateException("The SQL Server instance " & strSQLServerName & " must be restarted before Acctivate can continue. Please restart the SQL Server, then run Acctivate again.", ACCTivateExceptionTypes.ErrorAccessingDatabase)
                Else
                    Throw
                End If
            End Try
        End If

        '*** Begin Company DLL installation. It is critical that we have functions here that depend on the DLL
        If bCreateCompany = False Then
            ' The server name is looked up only for the restart message below.
            Dim strSQLServerName As String = Application.OpenCompanyConnectionInformation(m_ApplicationConfig, Nothing, m_CompanyID).ServerName

            'Do DLL registration first, so that triggers depending on it
            Dim dsDLLVersion As DataSet

            Dim nInstalledDLLVersion As Integer

            ' Any failure to read the version, such as the function not existing yet, is treated
            ' as version -1, which forces registration.
            Try
                dsDLLVersion = m_oDB.ExecuteWithResults(GetCompanyDLLVersionSql)
                ' Reads the first column of the first row; an empty result also raises and falls
                ' to -1.
                nInstalledDLLVersion = dsDLLVersion.Tables(0).Rows(0).Item(0)
            Catch ex As Exception
                nInstalledDLLVersion = -1
            End Try

            Try
                ' Registers again whenever the installed version is below 9 (including -1). The
                ' check after view and procedure verification requires exactly 9.
                If nInstalledDLLVersion < 9 Then
                    RegisterSQLAssembly(False)
                End If
            Catch ex As Exception
                ErrorLog.MsgLog(m_ApplicationConfig, "Error registering Acctivate Company Database SQL function assembly: " & Common.GetAllExceptionMessages(ex, " --> "), Nothing, "")
                ' Same translation as in the creation path: restart-related errors become an
                ' ACCTivateException and all others are rethrown unchanged.
                If ex.Message.Contains("This functionality requires .NET Framework 3.5") OrElse ex.Message.Contains("restart the server") Then
                    Throw New ACCTivateException("The SQL Server instance " & strSQLServerName & " must be restarted before Acctivate can continue. Please restart the SQL Server, then run Acctivate again.", ACCTivateExceptionTypes.ErrorAccessingDatabase)
                Else
                    Throw
                End If
            End Try

            '*** Make the order number index of tbOrders unique ***
            oTable = Nothing
            ' Renumbering is needed only when tbOrders exists and its tbOrders_OrderNumber index
            ' is missing or not unique. A missing tbOrders counts as already fixed.
            Dim boAlreadyFixed As Boolean = False
            ' The cast reaches the Contains overload that takes just a name on the schema
            ' collection.
            If DirectCast(m_oDB.Tables, Microsoft.SqlServer.Management.Smo.SchemaCollectionBase(Of Microsoft.SqlServer.Management.Smo.Table, Microsoft.SqlServer.Management.Smo.Database)).Contains("tbOrders") Then
                oTable = m_oDB.Tables("tbOrders")
                If oTable.Indexes.Contains("tbOrders_OrderNumber") Then
                    Dim oIndex1 As Microsoft.SqlServer.Management.Smo.Index = oTable.Indexes("tbOrders_OrderNumber")
                    ' Only an existing unique index skips the renumbering. An existing non-unique
                    ' index leaves boAlreadyFixed False.
                    If oIndex1.IsUnique Then boAlreadyFixed = True
                End If
            Else
                ' With no tbOrders there are no order numbers to renumber.
                boAlreadyFixed = True
            End If

            ' This runs before the table and index verification loop, so duplicates are renamed
            ' before indexes on tbOrders are verified.
            If boAlreadyFixed = False Then
                'Renumber duplicate orders, if any
                Using conSQL As New SqlConnection(m_DBConnect)
                    conSQL.Open()
                    ' ROW_NUMBER restarts for each OrderNumber and is ordered by EntryDate, so the
                    ' earliest order keeps its number and only RowNum above 1 is returned. Rows
                    ' come grouped by number, then in entry order.
                    Dim sqlCmd As New SqlCommand(";WITH DupOrders AS (SELECT ROW_NUMBER() OVER(PARTITION BY OrderNumber ORDER BY EntryDate) AS RowNum,GUIDOrder,OrderNumber,EntryDate FROM tbOrders AS o) SELECT * FROM DupOrders WHERE RowNum>1 ORDER BY OrderNumber,RowNum", conSQL)
                    Dim dtDupOrders As New DataTable
                    Using daDupOrders As New SqlDataAdapter(sqlCmd)
                        daDupOrders.Fill(dtDupOrders)
                    End Using

                    ' One prepared parameterised UPDATE is reused for every duplicate row, with
                    ' only the parameter values changing.
                    Dim cmdUpdateOrderNumLck As New SqlCommand("UPDATE tbOrders SET OrderNumber=@OrderNumber WHERE GUIDOrder=@GUID", conSQL)
                    cmdUpdateOrderNumLck.Parameters.Add("@OrderNumber", SqlDbType.VarChar, 40)
                    cmdUpdateOrderNumLck.Parameters.Add("@GUID", SqlDbType.UniqueIdentifier)
                    ' Prepare needs sized parameters, which is why @OrderNumber has an explicit
                    ' length of 40.
                    cmdUpdateOrderNumLck.Prepare()

                    OrderNumberUpdateCount = 0

                    'cycle through dups, renumbering
                    Dim sg As New SequenceGenerator("a"c, "z"c)
                    ' For example, three orders numbered 1001 yield rows with RowNum 2 and 3. The
                    ' suffix generator resets at 2, so those two orders get consecutive suffixes
                    ' and the first order stays 1001.
                    For Each drDupRow As DataRow In dtDupOrders.Rows
                        ' RowNum 2 is always the first row of a new duplicate group, because
                        ' RowNum 1 is filtered out by the query.
                        If CInt(drDupRow.Item("RowNum")) = 2 Then
                            sg.Reset()
                        End If
                        ' The new number is the old number with the next generated suffix
                        ' appended.
                        Dim strNewOrderNum = CStr(drDupRow.Item("OrderNumber")) & sg.GetNext
                        cmdUpdateOrderNumLck.Parameters("@GUID").Value = CType(drDupRow.Item("GUIDOrder"), System.Guid)
                        cmdUpdateOrderNumLck.Parameters("@OrderNumber").Value = strNewOrderNum
                        cmdUpdateOrderNumLck.ExecuteNonQuery()
                        OrderNumberUpdateCount += 1
                        ' Each rename is reported with its entry date, which is the detail the
                        ' later warning refers the user to.
                        SendStatus(DBVStatusTypes.Info, DBVObjectTypes.Database, strOriginalDBName, String.Format("Duplicate order number found: {0} entered on {1:G} was changed to {2}", drDupRow.Item("OrderNumber"), drDupRow.Item("EntryDate"), strNewOrderNum))
                    Next
                End Using
            End If
        End If

        'Look for pre-upgrade scripts and run them now
        If m_TemplateINI.ContainsKey("[PreUpgradeScripts]") Then
            ' A False result aborts the upgrade. On success the SMO table list is refreshed so
            ' tables changed by the scripts are seen by the loop below.
            If RunScripts(m_TemplateINI("[PreUpgradeScripts]"), False) Then
                oTables.Refresh()
            Else
                Throw New ACCTivateException("Error running pre-upgrade script", ACCTivateExceptionTypes.DBUpgradeException)
            End If
        End If

        '***** Verify tables *****
        'Get table number so we can calculate status percentage
        m_nTotalCount = lstTableNames.Count + m_dtViews.Rows.Count + m_dtStoredProcs.Rows.Count
        ' Fixed step allowances are added to the per-object counts for the progress percentage.
        ' For example, 100 tables, 50 views and 80 procedures give 230 + 39 + 2 + 1 = 272.
        m_nTotalCount += 39 '39 base version count
        m_nTotalCount += 2 'ENCRYPTKEYS step: load cymadll, encrypt
        m_nTotalCount += 1 'Final

        'and walk through tables
        m_nCurrentCount = 0
        ' bMobileATable latches True once any table is found managed by a subscription. It is
        ' never reset, and it later suppresses usage metrics.
        Dim bManagedBySync As Boolean, bMobileATable = False
        'This is needed to support DBs that aren't being synchronized at all
        Dim nonMergeReplicated As Boolean = Not m_oDB.Tables.Contains("sysmergearticles")
        ' One progress step is counted for each template table, whether it is created, verified or
        ' skipped.
        For Each strTableName In lstTableNames
            m_nCurrentCount += 1


            'Is the table in the table list BUT NOT in the pub
            If nonMergeReplicated = False Then
                ' Counts merge articles with this table's name under a subscription on this server
                ' with subscriber_type 2 for the company database. Both names are passed through
                ' DBQuote before being embedded.
                Dim ds As DataSet = m_oDB.ExecuteWithResults("SELECT COUNT(*) FROM sysmergearticles AS a INNER JOIN sysmergesubscriptions AS s ON s.pubid=a.pubid WHERE subscriber_server=@@SERVERNAME AND s.subscriber_type=2 AND name='" & Common.DBQuote(strTableName, True) & "' AND db_name='" & Common.DBQuote(m_CII.ACCTivateDatabaseName, True) & "'")
                ' Any non-zero count marks the table as managed by the subscription.
                bManagedBySync = (CInt(ds.Tables(0).Rows(0).Item(0)) <> 0)
                If bManagedBySync Then
                    bMobileATable = True
                End If
            Else
                bManagedBySync = False
            End If

            ' Four outcomes are possible: create a missing table, skip a missing managed table,
            ' verify an existing table fully, or verify only the indexes of a managed one.
            If oTables.Contains(strTableName) = False Then
                If bManagedBySync = False Then
                    'Is not and SHOULD Be
                    'Yes - create table
                    SendStatus(DBVStatusTypes.Create, DBVObjectTypes.Table, strTableName, "")
                    ' The collection is refreshed after creation so the new table can be fetched
                    ' by name on the next line.
                    CreateTable(strTableName)
                    oTables.Refresh()
                    oTable = oTables(strTableName)
                Else
                    SendStatus(DBVStatusTypes.Info, DBVObjectTypes.Table, strTableName, "Table is managed by subscription, but is missing")
                    ' The Nothing table stops the index check. The column and trigger checks are
                    ' already off because bManagedBySync is True.
                    oTable = Nothing 'We are careful to skip missing "managed by subscription" tables here
                End If
            Else
                'It IS in the table list and DOES exist in the DB
                'Yes, verify table
                SendStatus(DBVStatusTypes.CheckStatus, DBVObjectTypes.Table, strTableName, If(bManagedBySync, "Verifying table indexes only since it is managed by subscription", ""))
                ' The table is fetched from the already-loaded collection; no refresh is needed
                ' for existing tables.
                oTable = oTables(strTableName)
            End If
            'Verify table columns only
            If bManagedBySync = False Then VerifyTable(oTable)
            ' Indexes are checked for managed tables too, but only when the table exists.
            If oTable IsNot Nothing Then VerifyIndex(oTable)
            ' Column and trigger checks are skipped for managed tables. When they run, oTable is
            ' never Nothing.
            If bManagedBySync = False Then VerifyTrigger(oTable)
        Next
        'Or is it in the pub but NOT in the table list?
        'Leave it alone...
        oTables = Nothing


        'Check for missing default values even when a proper pub is in place 
        If bCreateCompany = False Then CheckCustomBitFieldDefaults()

        ' Views are verified after all tables, so the tables views select from have already been
        ' created or verified.
        VerifyViews(m_DBConnect)

        '******************** Now do SPs ****************
        VerifyStoredProcs()


        ' Runs for existing companies only, once registration and verification have finished.
        If bCreateCompany = False Then 'If we just created a database via ACCTivate then let's not check these...

            '************** Now check the DLL version.... ********************
            Dim ds As DataSet = m_oDB.ExecuteWithResults(GetCompanyDLLVersionSql)
            ' Unlike the earlier read, a failure here is not caught and ends the upgrade.
            Dim nSQLDLLVersion As Integer = ds.Tables(0).Rows(0).Item(0)
            If nSQLDLLVersion < 0 Then Throw New System.Exception("Could not find dbo.fnCompanyDbFunctionsVersion() on SQL Server")
            ' Anything other than exactly 9 stops the upgrade, including versions higher than 9.
            If nSQLDLLVersion <> 9 Then Throw New System.Exception(String.Format("dbo.fnCompanyDbFunctionsVersion() returned {0} instead of expected value of {1}", nSQLDLLVersion, 9))
        End If

        '***** End create sections *****

        '***** Begin UpdateDB *****
        Dim dbConnect As New SqlConnection(m_DBConnect)
        ' The Finally disposes dbConnect on every exit path, including the exceptions thrown
        ' below.
        Try
            dbConnect.Open()

            'Copy tables
            Dim jetoleDBConnection As String = JetProvider & IO.Path.Combine(m_DataPath, JetTemplateName)

            ' The data-copy, permission and password steps run only for an existing company.
            If bCreateCompany = False Then
                'Retrieve weight metric UOM here, while we're still using dbConnect (since there appear to be some
                'blocking issues associated with calling it out in UpgradeOrderPackToShipmentTables where
                'a second connection is utilized)
                Dim WeightMetricUOM As String = "Lb".ToUpper
                ' Falls back to "LB" when the option row is missing. A stored value is upper-cased
                ' the same way, so later comparisons see one case.
                Dim dsWeightMetricUOM As DataSet
                dsWeightMetricUOM = m_oDB.ExecuteWithResults("SELECT [Value] FROM [dbo].[tbSystemOption] WHERE [OptionGroup]='Inventory' AND [Option]='WeightMetricUOM'")
                If Not (dsWeightMetricUOM Is Nothing) AndAlso dsWeightMetricUOM.Tables.Count > 0 AndAlso dsWeightMetricUOM.Tables(0).Rows.Count > 0 Then
                    WeightMetricUOM = Common.CStr2(dsWeightMetricUOM.Tables(0).Rows(0).Item(0)).ToUpper
                End If

                ' Receives the already-open dbConnect, so the conversion reuses it rather than
                ' opening a second connection.
                ImportPackages.UpgradeOrderPackToShipmentTables(dbConnect, WeightMetricUOM)

                ' The OLE DB connection opens the template file at m_DataPath and is the source
                ' for every CopyTable and MergeTables call inside this block.
                Using con2 As New Data.OleDb.OleDbConnection(jetoleDBConnection)
                    con2.Open()
                    '******************** Upgrade DocImport Tables *****************
                    CopyTable(dbConnect, con2, "tbImpExpCodeVariation", False)
                    ' The last CopyTable argument differs per table (True for some, False for
                    ' others). Keep each table's value if calls are reordered or added.
                    CopyTable(dbConnect, con2, "tbImpExpSubdocument", False)

                    CopyTable(dbConnect, con2, "tbImpExpDataType", False)
                    CopyTable(dbConnect, con2, "tbImpExpDocumentColumn", True)
                    CopyTable(dbConnect, con2, "tbImpExpDocumentTable", False)
                    CopyTable(dbConnect, con2, "tbImpExpDocumentType", False)
                    CopyTable(dbConnect, con2, "tbImpExpFileType", False)

                    'Copy imp exp default tables
                    CopyTable(dbConnect, con2, "tbImportDocumentOptions", False)
                    CopyTable(dbConnect, con2, "tbImportDefaultOptions", False)
                    CopyTable(dbConnect, con2, "tbImportDefaultTable", False)
                    CopyTable(dbConnect, con2, "tbImportDefaultSourceFields", False)
                    CopyTable(dbConnect, con2, "tbImportDefaultMap", True)
                    CopyTable(dbConnect, con2, "tbImportDefaultConversion", True)
                    CopyTable(dbConnect, con2, "tbImportDefaultNamespace", False)

                    ' Reports are updated between the import/export tables and the permission
                    ' tables, using both connections.
                    UpdateReports(dbConnect, con2)


                    CopyTable(dbConnect, con2, "tbAccessPermissionGroup", False)
                    CopyTable(dbConnect, con2, "tbAccessPermissionMaster", False)
                    CopyTable(dbConnect, con2, "tbBarcodeType", False)


                    ' Runs after the permission group and master tables have been copied.
                    UpdateAccessPermissions(dbConnect)

                    MergeTables(dbConnect, con2)

                    ' Runs last inside the OLE DB block, after the table merges.
                    HashUserPasswords(dbConnect)
                End Using
            End If

            'Look for post-upgrade scripts and run them now
            If m_TemplateINI.ContainsKey("[PostUpgradeScripts]") Then
                ' Post-upgrade scripts run for both new and existing databases; a False result
                ' aborts the upgrade.
                If RunScripts(m_TemplateINI("[PostUpgradeScripts]"), True) Then
                Else
                    Throw New ACCTivateException("Error running post-upgrade script", ACCTivateExceptionTypes.DBUpgradeException)
                End If
            End If

            If bCreateCompany = False Then
                ' Company-only finishing steps are encryption of the stored keys and statistics
                ' refresh.
                EncryptCCEncryptionKeys(dbConnect)

                SendStatus(DBVStatusTypes.Info, DBVObjectTypes.Database, strOriginalDBName, "Updating index statistics")
                ' A statistics failure is only reported as information and does not stop the
                ' upgrade.
                Try
                    Using cmdUpdateStats As New SqlCommand("EXEC dbo.spUpdateIndexStats", dbConnect)
                        ' A 1200-second timeout allows long statistics runs on large databases.
                        cmdUpdateStats.CommandTimeout = 1200
                        cmdUpdateStats.ExecuteNonQuery()
                    End Using
                Catch ex As Exception
                    SendStatus(DBVStatusTypes.Info, DBVObjectTypes.Database, strOriginalDBName, String.Format("Error updating index statistics: {0}", Common.GetAllExceptionMessages(ex, " --> ")))
                End Try
            End If

            ' Counts the final step included in m_nTotalCount.
            m_nCurrentCount += 1

            'store version row 
            DBVersion = GetDBVersion(m_DBConnect)
            ' The new version comes from the Version key in the Global section of the template. It
            ' is sent as VarChar(10), as is the previous version.
            Dim NewVersion As String = Common.GetINIString(m_TemplatePath, "Global", "Version")
            ' Now is local time and is stored as the upgrade date.
            Dim UpgradeDate As DateTime = Now
            ' The previous version is read before the insert, so it describes the database before
            ' this row is added.
            Using sqlCmd As New SqlCommand
                With sqlCmd
                    Dim dbField As String = ""
                    .Connection = dbConnect
                    ' The next RecordID is computed in the same statement: an empty [~Version]
                    ' table yields 1, otherwise the maximum plus 1. dbField is empty, so no extra
                    ' column is added.
                    .CommandText = "INSERT INTO [~Version] (RecordID,CurrentVersion,PreviousVersion,UpgradeDate" & dbField & ") " & _
                                        "SELECT COALESCE(MAX(RecordID),0)+1,@CurrentVersion,@PreviousVersion,@UpgradeDate" & dbField.Replace(",", ",@") & " " & _
                                            "FROM [~Version]"
                    .Parameters.Add("@CurrentVersion", SqlDbType.VarChar, 10).Value = NewVersion
                    .Parameters.Add("@PreviousVersion", SqlDbType.VarChar, 10).Value = DBVersion
                    .Parameters.Add("@UpgradeDate", SqlDbType.DateTime).Value = UpgradeDate
                    .ExecuteNonQuery()
                End With
            End Using

            ' The caller's variable now holds the version just recorded.
            DBVersion = NewVersion

            ' Usage metrics are skipped when creating a database or when any table is managed by a
            ' subscription.
            If bCreateCompany = False And Not bMobileATable Then
                CollectUsageMetricsExistingConnection(dbConnect)
                SendUsageMetricsIfParticipatingExistingConnection(dbConnect)
            End If


            ' The count covers all renumbered orders, not distinct order numbers. For example,
            ' three orders sharing one number give a count of 2.
            If OrderNumberUpdateCount <> 0 Then
                SendStatus(DBVStatusTypes.Warning, DBVObjectTypes.Database, strOriginalDBName, "Acctivate has detected duplicate sales order numbers and has renumbered them by appending a suffix (""a"", ""b"", etc...). Please view the Acctivate log file for detailed information on which orders were renumbered." & vbNewLine & vbNewLine & _
                                "Number of duplicate order numbers: " & OrderNumberUpdateCount.ToString)
            End If

            ' Each tuple is a trigger name and a flag. A True flag sorts the trigger into the
            ' INSTEAD OF list.
            Dim lstCustomTriggers As List(Of Tuple(Of String, Boolean)) = HasCustomTrigger()
            If lstCustomTriggers.Count > 0 Then
                Dim lstStandardTriggers, lstInsteadOfTriggers As List(Of String)
                ' The list is split into ordinary and INSTEAD OF triggers, so the message can warn
                ' more strongly about the second kind.
                lstStandardTriggers = lstCustomTriggers.Where(Function(Item) Not Item.Item2).Select(Function(Item) Item.Item1).ToList
                lstInsteadOfTriggers = lstCustomTriggers.Where(Function(Item) Item.Item2).Select(Function(Item) Item.Item1).ToList

                ' Each joined list ends with a line break, so the text that follows starts on a
                ' new line.
                Dim strStandardTriggers As String = String.Join(vbCrLf, lstStandardTriggers) & vbCrLf
                Dim strInsteadOfTriggers As String = String.Join(vbCrLf, lstInsteadOfTriggers) & vbCrLf

                Dim strStandardTriggerMsg = "The database contains the following custom triggers: " & vbCrLf
                Dim strInsteadOfTriggerMsg = "The database contains the following custom ""INSTEAD OF"" triggers: " & vbCrLf
                Dim strReviewTriggers = vbCrLf & "Please review any custom triggers on standard Acctivate tables."
                Dim strInsteadOfTriggerWarning = " ""INSTEAD OF"" triggers will prevent Acctivate from working properly and should be removed."

                ' The three Ifs cover both lists, ordinary only, and INSTEAD OF only. The outer
                ' Count > 0 check rules out the case where both are empty.
                If lstStandardTriggers.Count > 0 And lstInsteadOfTriggers.Count > 0 Then
                    strStandardTriggerMsg += strStandardTriggers & vbCrLf &
                        " and the following custom ""INSTEAD OF"" triggers: " & strInsteadOfTriggers & strReviewTriggers & strInsteadOfTriggerWarning
                End If
                If lstStandardTriggers.Count > 0 And lstInsteadOfTriggers.Count = 0 Then
                    strStandardTriggerMsg += strStandardTriggers & strReviewTriggers
                End If
                ' Here the message is replaced, not appended, so it opens with the INSTEAD OF
                ' wording.
                If lstStandardTriggers.Count = 0 And lstInsteadOfTriggers.Count > 0 Then
                    strStandardTriggerMsg = strInsteadOfTriggerMsg & strInsteadOfTriggers & strReviewTriggers & strInsteadOfTriggerWarning
                End If
                ' One warning is sent that lists all the custom triggers.
                SendStatus(DBVStatusTypes.Warning, DBVObjectTypes.Database, strOriginalDBName, strStandardTriggerMsg)
            End If

            ' Only a warning: a major version below 10 does not stop the upgrade.
            If m_oServer.VersionMajor < 10 Then
                SendStatus(DBVStatusTypes.Warning, DBVObjectTypes.Database, strOriginalDBName, "Acctivate is currently running on an old version of SQL Server (version " & m_oServer.VersionString.Replace(vbLf, vbCrLf) & "). Future versions of Acctivate will require SQL Server 2008 (version 10.0) or later, so please make plans to upgrade to the latest version of SQL Server.")
            End If

        Finally
            ' Disposal also closes the connection; the Nothing check is defensive, since dbConnect
            ' is assigned before the Try.
            If dbConnect IsNot Nothing Then
                dbConnect.Dispose()
            End If
        End Try

        ' Reached only when no step above threw.
        SendStatus(DBVStatusTypes.Info, DBVObjectTypes.Database, strOriginalDBName, "Update completed")
    End Sub

End Class

End Namespace
