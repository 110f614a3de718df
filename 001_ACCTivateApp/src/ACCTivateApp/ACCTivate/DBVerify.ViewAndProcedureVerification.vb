' Brings views, table-valued functions, stored procedures and the indexes on schema-bound views in
' the connected database into line with the definitions held in the class's data tables, working
' through the SMO objects reached from m_oDB. Each verifier walks its rows, advances the shared
' m_nCurrentCount, and reports progress and mismatches through SendStatus. It then creates the
' object, alters it, or drops and recreates it. Stored text is compared with the expected text by
' IsSQLEquivalent, which parses both and compares their significant tokens. VerifyViews calls
' VerifyViewIndex only after a schema-bound view exists in its expected form, so the indexes are
' checked against the current view.
#If Not IS_ACCTIVATEAPP Then
Imports CrystalDecisions.CrystalReports.Engine

#End If
Imports Microsoft.SqlServer.Management.Smo
#If Not IS_ACCTIVATEAPP Then
Imports Microsoft.SqlServer.Management.Common
#End If
Imports Microsoft.SqlServer.Management.SqlParser
#If Not IS_ACCTIVATEAPP Then
Imports Microsoft.SqlServer.Management.Sdk.Sfc
#End If

Namespace ACCTivateApp.ACCTivate
Partial Public Class DBVerify
    Implements ACCTivateAppInterfaces.IDBVerify
    Implements ACCTivateAppInterfaces.IDBVerifyEventHookup

#Region "Members"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Each m_dtViews row holds a name in ViewName and a definition in SQL. A name ending in ")" is
    ''' handled as a table-valued function with its parameter list attached, and any other name as a
    ''' view. DBConnect is used only to expand the view SQL before comparison. The method returns at
    ''' once when the table has no rows.
    ''' </summary>
    Private Sub VerifyViews(DBConnect As String)
        If m_dtViews.Rows.Count = 0 Then Exit Sub
        Dim ViewScripter As ViewCollection
        ' Both collections are read once and reused for every row, so Contains and the indexer
        ' look up objects already present in the database.
        ViewScripter = m_oDB.Views
        Dim oUDFScripter As UserDefinedFunctionCollection = m_oDB.UserDefinedFunctions


        For Each ViewRow As DataRow In m_dtViews.Rows
            Dim ViewNameFull As String = ViewRow("ViewName")
            Dim bIsFunction As Boolean
            Dim LocalViewName As String = ""
            ' The counter is shared with the other verifiers, so progress keeps counting across
            ' views, functions and procedures.
            m_nCurrentCount += 1

            'See if this is a view or a function
            bIsFunction = ViewNameFull.EndsWith(")")

            ' For the name "fnX(@A int)", IndexOf("(") is 3, so LocalViewName becomes "fnX" and
            ' the parameter text "(@A int)" is kept for the function header.
            If bIsFunction Then
                'Function - parse function name
                LocalViewName = ViewNameFull.Substring(0, ViewNameFull.IndexOf("("c))
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Verifying, ACCTivateAppInterfaces.DBVObjectTypes.DBVFunction, LocalViewName, "")
            Else
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Verifying, ACCTivateAppInterfaces.DBVObjectTypes.DBVView, ViewNameFull, "")
            End If


            Dim viewDB As View = Nothing

            If bIsFunction = False Then

                '' View SQL
                Dim strViewSQL As String = ExpandViewSQL(DBConnect, ViewNameFull, ViewRow("SQL"))
                Dim bSchemaBinding As Boolean = False
                ' A stored definition may start with the schema-binding option. The 19 removed
                ' characters are exactly "WITH SCHEMABINDING ", and the option moves into the
                ' header, where the CREATE VIEW syntax needs it.
                If strViewSQL.StartsWith("WITH SCHEMABINDING ") Then
                    '' We will create the view with schemabinding if needed
                    strViewSQL = strViewSQL.Substring(19)
                    bSchemaBinding = True
                End If


                ' The header rebuilt here is the same for creation and comparison, so an existing
                ' view is judged against exactly the text that would be written.
                Dim viewHeaderSQL As String = "CREATE VIEW [" & ViewNameFull & "] " & If(bSchemaBinding, "WITH SCHEMABINDING ", "") & "AS "

                ' A missing view is created with ANSI NULLS and QUOTED IDENTIFIER on. These are
                ' the same settings that make an existing view count as mismatched when they are
                ' off.
                If ViewScripter.Contains(ViewNameFull) = False Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Creating, ACCTivateAppInterfaces.DBVObjectTypes.DBVView, ViewNameFull, "")
                    viewDB = New View(m_oDB, ViewNameFull)
                    viewDB.AnsiNullsStatus = True
                    viewDB.QuotedIdentifierStatus = True
                    viewDB.TextHeader = viewHeaderSQL
                    viewDB.TextBody = strViewSQL
                    viewDB.Create()
                Else
                    viewDB = ViewScripter(ViewNameFull)
                    ' This flag is set when any mismatch is found, despite its name. It collects
                    ' every reason before a single Alter.
                    Dim bViewMatched As Boolean = False
                    If viewDB.AnsiNullsStatus = False Then
                        SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVView, ViewNameFull, "ANSI NULLS")
                        bViewMatched = True
                    End If

                    If viewDB.QuotedIdentifierStatus = False Then
                        SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVView, ViewNameFull, "QUOTED IDENTIFIER")
                        bViewMatched = True
                    End If

                    Dim bIsMatch As Tuple(Of Boolean, Boolean) '' Item1: SQL is equivalent, Item2: SQL contains *
                    bIsMatch = IsSQLEquivalent(viewDB.TextHeader & viewDB.TextBody, viewHeaderSQL & strViewSQL)
                    ' Item2 can only be true when Item1 is true, so an equivalent definition that
                    ' still contains the wildcard is also rewritten. Writing it again makes the
                    ' server store the text anew.
                    If bIsMatch.Item1 = False OrElse bIsMatch.Item2 = True Then
                        SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVView, ViewNameFull, If(bIsMatch.Item2, "Command contains *", "Command"))
                        bViewMatched = True
                    End If

                    If bViewMatched = True Then
                        With viewDB
                            .AnsiNullsStatus = True
                            .QuotedIdentifierStatus = True
                            ' TextMode is switched on before the header and body are assigned, so
                            ' Alter sends the supplied text rather than a definition SMO scripts
                            ' from object properties.
                            .TextMode = True
                            .TextHeader = viewHeaderSQL
                            .TextBody = strViewSQL
                            .Alter()
                        End With
                    End If
                End If

                ' This runs both after creation and after any Alter, because the indexes of a
                ' schema-bound view are checked against the view as it now stands.
                If bSchemaBinding = True Then
                    '' Verify indexes on Schema bound views
                    VerifyViewIndex(viewDB)
                End If

            Else
                ' Function processing here

                Dim strFunctionSQL As String = ViewRow("SQL")

                'Process for function already defined in database
                ' Add "CREATE FUNCTION [" & ViewName & "] " to beginning of command
                ' !!! Add "RETURNS TABLE AS " to after @VarTableName in command
                Dim strFunctionHeaderSQL As String = "CREATE FUNCTION [" & LocalViewName & "] " & ViewNameFull.Substring(LocalViewName.Length) & " "
                ' The function SQL is split into header and body at the first recognised marker,
                ' in this order: " BEGIN ", then " AS EXTERNAL NAME ", then "RETURNS TABLE AS ". A
                ' row that matches none of them is reported as malformed and skipped.
                Dim strFunctionBodySQL As String

                'Split into well defined pair
                Dim nContinueSplitPoint As Integer = strFunctionSQL.IndexOf(" BEGIN ")
                If nContinueSplitPoint < 0 Then
                    'Check for external function
                    nContinueSplitPoint = strFunctionSQL.IndexOf(" AS EXTERNAL NAME ")
                    If nContinueSplitPoint >= 0 Then
                        Dim nStartExternalClass As Integer
                        Dim nStartClassName As Integer
                        ' In "AS EXTERNAL NAME Asm.Cls.Fn", the assembly name runs from just after
                        ' the marker up to the first "."; here that gives "Asm".
                        nStartExternalClass = nContinueSplitPoint + " AS EXTERNAL NAME ".Length
                        nStartClassName = strFunctionSQL.IndexOf("."c, nStartExternalClass)
                        If nStartClassName < 0 Then
                            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Verifying, ACCTivateAppInterfaces.DBVObjectTypes.DBVFunction, LocalViewName, "Malformed SQL for external function")
                            Continue For
                        Else
                            Dim strAssemblyName As String

                            strAssemblyName = strFunctionSQL.Substring(nStartExternalClass, nStartClassName - nStartExternalClass)
                            ' A function whose assembly is not registered is reported and skipped,
                            ' with no create or drop. SQLAssemblyExists decides whether it is
                            ' registered.
                            If SQLAssemblyExists(strAssemblyName) = False Then
                                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Verifying, ACCTivateAppInterfaces.DBVObjectTypes.DBVFunction, LocalViewName, String.Format("Skipping because assembly {0} is not registered", strAssemblyName))
                                Continue For
                            End If
                        End If
                    End If
                End If
                If nContinueSplitPoint >= 0 Then
                    ' The split keeps the leading space in the header, so the body starts with
                    ' "BEGIN" or "AS EXTERNAL NAME".
                    strFunctionHeaderSQL &= strFunctionSQL.Substring(0, nContinueSplitPoint + 1)
                    strFunctionBodySQL = strFunctionSQL.Substring(nContinueSplitPoint + 1)
                Else
                    nContinueSplitPoint = strFunctionSQL.IndexOf("RETURNS TABLE AS ")
                    If nContinueSplitPoint < 0 Then
                        SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Verifying, ACCTivateAppInterfaces.DBVObjectTypes.DBVFunction, LocalViewName, "Malformed SQL")
                        Continue For
                    Else
                        ' The added 17 is the length of "RETURNS TABLE AS ", so the header ends
                        ' right after that phrase and the body holds the inline query.
                        strFunctionHeaderSQL &= strFunctionSQL.Substring(0, nContinueSplitPoint + 17)
                        strFunctionBodySQL = strFunctionSQL.Substring(nContinueSplitPoint + 17)
                    End If
                End If
                Dim bChangeFunction As Boolean = False
                If oUDFScripter.Contains(LocalViewName) = True Then
                    Dim UDFTemp As UserDefinedFunction
                    UDFTemp = oUDFScripter(LocalViewName)
                    ' The ANSI NULLS and QUOTED IDENTIFIER settings are checked only when the text
                    ' already matches, and they are checked in that order. Only the first mismatch
                    ' found is reported.
                    If IsSQLEquivalent(UDFTemp.TextHeader & UDFTemp.TextBody, strFunctionHeaderSQL & strFunctionBodySQL).Item1 = False Then
                        SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVFunction, LocalViewName, "Command")
                        bChangeFunction = True
                    Else
                        If UDFTemp.AnsiNullsStatus = False Then
                            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVFunction, LocalViewName, "ANSI NULLS")
                            bChangeFunction = True
                        ElseIf UDFTemp.QuotedIdentifierStatus = False Then
                            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVFunction, LocalViewName, "QUOTED IDENTIFIER")
                            bChangeFunction = True
                        End If
                    End If
                    If bChangeFunction = True Then
                        ' Functions are dropped and created again rather than altered. The new
                        ' object below is built fresh, so its settings and text come only from
                        ' this row.
                        UDFTemp.Drop()
                    End If
                Else
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Creating, ACCTivateAppInterfaces.DBVObjectTypes.DBVFunction, LocalViewName, "")
                    bChangeFunction = True
                End If
                If bChangeFunction = True Then
                    Dim UDFTemp As New UserDefinedFunction(m_oDB, LocalViewName)
                    UDFTemp.AnsiNullsStatus = True
                    UDFTemp.QuotedIdentifierStatus = True
                    UDFTemp.TextHeader = strFunctionHeaderSQL 'Function header
                    UDFTemp.TextBody = strFunctionBodySQL
                    UDFTemp.Create()
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Compares the indexes on one schema-bound view with the rows for that view in m_dtViewIndexes
    ''' and m_dtViewIndexColumns. The work runs in three passes. Pass one marks indexes that have no
    ''' matching row. Pass two marks indexes whose type, uniqueness or columns differ. Pass three
    ''' drops every marked index and then creates every expected index that is absent. A changed
    ''' index is therefore dropped and built again, never altered.
    ''' </summary>
    Private Sub VerifyViewIndex(viewDB As View)
        Dim aDrop As New List(Of String)
        Dim aFieldList1 As New List(Of String)
        Dim bCreate As Boolean
        Dim Indexes As IndexCollection
        Indexes = viewDB.Indexes

        ' The collection is refreshed so that indexes left over from a view that was just created
        ' or altered are not read from a stale cache.
        Indexes.Refresh()

        For Each Index As Index In Indexes
            Dim drCheck() As DataRow
            drCheck = m_dtViewIndexes.Select("ViewName='" & viewDB.Name & "' AND IndexName='" & Index.Name & "'")
            If drCheck.Length = 0 Then
                'Index does not exist - remove this one
                aDrop.Add(Index.Name)

            End If
        Next

        ' A PrimaryKey row means the index should be clustered and unique. The checks below stop
        ' at the first difference in type, uniqueness or column count. Only after those match are
        ' the columns compared one by one.
        Dim drFields() As DataRow
        drFields = m_dtViewIndexes.Select("ViewName='" & viewDB.Name & "'")
        For Each drField As DataRow In drFields
            Dim drCheck() As DataRow
            drCheck = m_dtViewIndexColumns.Select("ViewName='" & viewDB.Name & "' AND IndexName='" & CStr(drField("IndexName")) & "'")
            If Indexes.Contains(CStr(drField("IndexName"))) Then
                'Index exists (and not dropped) - compare to see if there are changes
                Dim Index As Index
                Index = Indexes(CStr(drField("IndexName")))
                bCreate = False
                Dim Columns As IndexedColumnCollection = Index.IndexedColumns
                ' Example: an index that is clustered and unique, against a row where PrimaryKey
                ' is False, gives True <> False. That reports "Clustered Unique" even when the
                ' Unique field agrees.
                If (Index.IndexType = IndexType.ClusteredIndex AndAlso Index.IsUnique = True) <> drField.Field(Of Boolean)("PrimaryKey") Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVIndex, Index.Name, "Clustered Unique")
                    bCreate = True
                ElseIf Index.IsUnique <> drField.Field(Of Boolean)("Unique") Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVIndex, Index.Name, "Unique")
                    bCreate = True
                ElseIf Columns.Count <> drCheck.Length Then
                    'Check columns
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVIndex, Index.Name, "Column lists")
                    bCreate = True
                Else
                    ' A column that is missing ends the loop at once. A mismatch in the Included
                    ' flag only sets the flag, and the remaining columns are still checked.
                    For Each ChkColumns As IndexedColumn In Columns
                        Dim drChkColumns() As DataRow
                        drChkColumns = m_dtViewIndexColumns.Select("ViewName='" & viewDB.Name & "' AND IndexName='" & Index.Name & "' AND ColumnName='" & ChkColumns.Name & "'")

                        If drChkColumns.Length = 0 Then
                            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVIndex, Index.Name, "Column lists")
                            bCreate = True
                            Exit For
                        ElseIf CBool(drChkColumns(0)("Included")) <> ChkColumns.IsIncluded Then
                            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVIndex, Index.Name, "Included")
                            bCreate = True
                        End If

                    Next
                End If
                If bCreate = True Then
                    aDrop.Add(Index.Name)
                End If
            Else
                'Index does not exist - Create from scratch
            End If
        Next
        ' Drops are done after the enumeration so the collection is not changed while it is
        ' walked. Contains guards against a name that was added to the list in both passes.
        For Each DropName As String In aDrop
            If Indexes.Contains(DropName) Then
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Removing, ACCTivateAppInterfaces.DBVObjectTypes.DBVIndex, DropName, "")
                Indexes(DropName).Drop()
                Indexes.Refresh()
            End If
        Next

        ' Every expected index that is now absent is created here. This covers new indexes as well
        ' as those dropped above because they differed.
        For Each drField As DataRow In m_dtViewIndexes.Select("ViewName='" & viewDB.Name & "'")
            Dim strIndexName As String = drField("IndexName")
            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Verifying, ACCTivateAppInterfaces.DBVObjectTypes.DBVIndex, strIndexName, "")

            'Index does not exist in database - create it.
            If Indexes.Contains(strIndexName) = False Then
                'Possible new index
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Creating, ACCTivateAppInterfaces.DBVObjectTypes.DBVIndex, strIndexName, "")
                Dim indexDB As New Index(viewDB, strIndexName)
                With indexDB
                    Dim drCheck() As DataRow
                    drCheck = m_dtViewIndexColumns.Select("ViewName='" & viewDB.Name & "' AND IndexName='" & strIndexName & "'")
                    ' PrimaryKey makes the index clustered and unique. Otherwise, Unique alone
                    ' decides uniqueness on a nonclustered index.
                    .IndexType = If(drField.Field(Of Boolean)("PrimaryKey"), IndexType.ClusteredIndex, IndexType.NonClusteredIndex)
                    .IsUnique = (drField.Field(Of Boolean)("PrimaryKey") OrElse drField.Field(Of Boolean)("Unique"))
                    ' Columns are added in the order that DataTable.Select returns the rows, and
                    ' each takes its Included flag from its row.
                    For Each drCheck1 As DataRow In drCheck
                        Dim newIndexCol As New IndexedColumn(indexDB, drCheck1("ColumnName"))
                        newIndexCol.IsIncluded = CBool(drCheck1("Included"))
                        .IndexedColumns.Add(newIndexCol)
                    Next
                    .Create()
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each m_dtStoredProcs row gives SPName, which may carry a trailing " WITH ..." option clause,
    ''' and SQL, which holds the parameters and body. The header and body are rebuilt from these.
    ''' The procedure is created when missing and altered when its settings or text differ.
    ''' </summary>
    Private Sub VerifyStoredProcs()
        If m_dtStoredProcs.Rows.Count = 0 Then Exit Sub
        Dim spScripter As StoredProcedureCollection
        spScripter = m_oDB.StoredProcedures

        For Each row As DataRow In m_dtStoredProcs.Rows
            Dim SPName As String = row("SPName")

            Dim strSPParm As String = ""
            Dim nSPParms As Integer = SPName.IndexOf(" WITH ")
            Dim SQL As String
            Dim strSPOwner As String = ""
            m_nCurrentCount += 1
            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Verifying, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "")

            If nSPParms >= 0 Then
                ' For "P1 WITH EXECUTE AS OWNER", the " WITH " found at index 2 gives the name
                ' "P1" and the option text "WITH EXECUTE AS OWNER " with a trailing space.
                strSPParm = SPName.Substring(nSPParms + 1) & " "
                SPName = SPName.Substring(0, nSPParms)
                ' The {dbowner} placeholder is replaced with the database principal that maps to
                ' the database owner. That principal is looked up in sys.databases and
                ' sys.database_principals.
                If strSPParm.Contains(" EXECUTE AS '{dbowner}'") Then
                    'Need to determine database owner
                    Dim bOwnerReassigned As Boolean = False
                    ' The loop runs at most twice. When the owner login has no principal in this
                    ' database, authorization is given to that login and the query runs again. A
                    ' second miss is reported, and the procedure is skipped.
                    Do
                        SQL = "SELECT dp.name,SUSER_SNAME(d.owner_sid) AS owner_name " &
                                    "FROM sys.databases AS d " &
                                    "LEFT JOIN sys.database_principals AS dp ON dp.sid=d.owner_sid " &
                                    "WHERE database_id=DB_ID()"
                        Dim db As DataTable

                        db = m_oDB.ExecuteWithResults(SQL).Tables(0)
                        If db.Rows.Count = 0 Then
                            'Error
                            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "Could not locate record for database in sys.databases")
                            ' Inside this Do loop, Continue For moves on to the next stored
                            ' procedure row and abandons the current one.
                            Continue For
                        End If
                        Dim drDB As DataRow
                        drDB = db.Rows(0)
                        If IsDBNull(drDB(0)) = False Then
                            strSPOwner = drDB.Field(Of String)(0)
                        Else
                            If bOwnerReassigned = True Then
                                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "Could not determine database principal name for the database owner when creating stored procedure to execute as owner")
                                Continue For
                            End If
                            ' Both names are wrapped in square brackets with any "]" doubled. When
                            ' no owner login name comes back, an empty string is used instead.
                            SQL = String.Format("ALTER AUTHORIZATION ON DATABASE::[{0}] TO [{1}]", m_oDB.Name.Replace("]", "]]"), If(drDB.Field(Of String)(1), "").Replace("]", "]]"))
                            Try
                                m_oDB.ExecuteNonQuery(SQL)
                            Catch ex As Exception
                                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "Could not change database owner: " & Common.GetAllExceptionMessages(ex, " --> "))
                                Continue For
                            End Try
                            bOwnerReassigned = True
                        End If
                    Loop While String.IsNullOrEmpty(strSPOwner)
                    strSPParm = strSPParm.Replace("{dbowner}", strSPOwner)
                End If
            End If

            SQL = row("SQL")
            Dim nSPBodyStart As Integer
            ' The value -1 makes the same Substring calls work in both cases. For SQL "AS SELECT
            ' 1", the header gets "AS " and the body "SELECT 1". For "@Id int AS SELECT 1", " AS "
            ' is found at 7, so the header gets "@Id int AS " and the body "SELECT 1".
            If SQL.StartsWith("AS ") Then
                nSPBodyStart = -1
            Else
                nSPBodyStart = SQL.IndexOf(" AS ")
                If nSPBodyStart < 0 Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Verifying, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "Malformed SQL")
                    Continue For
                End If
            End If
            ' The option clause sits between the bracketed name and the parameters. This mirrors
            ' the syntax of CREATE PROCEDURE ... WITH ... AS.
            Dim spHeaderSQL As String = "CREATE PROCEDURE [" & SPName & "] " & strSPParm & SQL.Substring(0, nSPBodyStart + 4)
            Dim spBodySQL As String = SQL.Substring(nSPBodyStart + 4)

            If spScripter.Contains(SPName) = False Then
                SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Creating, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "")
                Dim spDB As StoredProcedure = New StoredProcedure(m_oDB, SPName)
                spDB.AnsiNullsStatus = True
                spDB.QuotedIdentifierStatus = True
                spDB.TextHeader = spHeaderSQL
                spDB.TextBody = spBodySQL
                spDB.Create()
            Else
                Dim spDB As StoredProcedure
                ' This flag is set when any mismatch is found, despite its name. All three checks
                ' run, so every difference is reported before the single Alter.
                Dim bSPMatched As Boolean = False
                spDB = spScripter(SPName)
                If spDB.AnsiNullsStatus = False Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "ANSI NULLS")
                    bSPMatched = True
                End If

                If spDB.QuotedIdentifierStatus = False Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "QUOTED IDENTIFIER")
                    bSPMatched = True
                End If

                ' Unlike views, procedures ignore the wildcard result. Only the text equivalence
                ' decides whether the procedure is altered.
                If IsSQLEquivalent(spDB.TextHeader & spDB.TextBody, spHeaderSQL & spBodySQL).Item1 = False Then
                    SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Mismatch, ACCTivateAppInterfaces.DBVObjectTypes.DBVStoredProcedure, SPName, "Command")
                    bSPMatched = True
                End If

                If bSPMatched = True Then
                    With spDB
                        .AnsiNullsStatus = True
                        .QuotedIdentifierStatus = True
                        .TextMode = True
                        .TextHeader = spHeaderSQL
                        .TextBody = spBodySQL
                        .Alter()
                    End With
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Drops every index on the table that has a column whose name matches ColumnName, compared
    ''' without regard to case. The names are collected first so the index collection is not changed
    ''' while it is enumerated.
    ''' </summary>
    Private Sub DeleteIndexReferencing(tblDB As Table, ColumnName As String)
        'In eDB, can not have indexes against text columns, so there is no issue
        Dim aDrop As New List(Of String)
        Dim indexes As IndexCollection
        indexes = tblDB.Indexes
        For Each index As Index In indexes
            For Each indexCol As IndexedColumn In index.IndexedColumns
                ' An index is added to the list once, even when several of its columns match,
                ' because the inner loop stops at the first match.
                If indexCol.Name.Equals(ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                    aDrop.Add(index.Name)
                    Exit For
                End If
            Next
        Next
        For Each DropIndexName As String In aDrop
            indexes(DropIndexName).Drop()
        Next
    End Sub

    ''' <summary>
    ''' m_dictSchemaBoundViewDependents maps a table name to the names of schema-bound views that
    ''' depend on it. A table with no entry returns at once.
    ''' </summary>
    Private Sub DeleteSchemaBoundViewsReferencing(TableName As String)
        If m_dictSchemaBoundViewDependents.ContainsKey(TableName) = False Then Exit Sub
        For Each Viewname As String In m_dictSchemaBoundViewDependents(TableName)
            SendStatus(ACCTivateAppInterfaces.DBVStatusTypes.Removing, ACCTivateAppInterfaces.DBVObjectTypes.DBVView, Viewname, "references " & TableName)
            ' The null-conditional call skips any listed name that the Views collection does not
            ' return.
            m_oDB.Views(Viewname)?.Drop()
        Next
    End Sub
    ''' <summary>
    ''' Test if two pieces of SQL are equivalent (ignoring white space and comments)
    ''' </summary>
    ''' <param name="SQL1"></param>
    ''' <param name="SQL2"></param>
    ''' <returns>First component that is true if SQL are equivalent, second component true if SQL contains *</returns>
    ''' <remarks></remarks>
    Private Shared Function IsSQLEquivalent(SQL1 As String, SQL2 As String) As Tuple(Of Boolean, Boolean)
        ' Both inputs are parsed, and only the significant tokens are kept. Tokens with Id 945 are
        ' also left out of both sequences. SqlTokenComparer then compares the two streams in
        ' order.
        Dim tokens1, tokens2 As IEnumerable(Of Parser.Token)
        Dim def1 = Parser.Parser.Parse(SQL1).Script
        Dim def2 = Parser.Parser.Parse(SQL2).Script

        Dim expectedTokens As Integer = 945
        tokens1 = def1.Tokens.Where(Function(t) t.IsSignificant AndAlso t.Id <> expectedTokens)
        tokens2 = def2.Tokens.Where(Function(t) t.IsSignificant AndAlso t.Id <> expectedTokens)

        ' When the streams differ, the wildcard scan is skipped, and the result is (False, False).
        ' The second value is computed only for equivalent SQL.
        If tokens1.SequenceEqual(tokens2, New SqlTokenComparer) = False Then
            Return Tuple.Create(Of Boolean, Boolean)(False, False)
        End If
        ' Only the first statement's tokens are scanned. This is enough, because at this point the
        ' two sequences are equal under the comparer.
        Return Tuple.Create(Of Boolean, Boolean)(True, SQLContainsWildcard(tokens1))
    End Function

    Private Shared Function SQLContainsWildcard(Tokens As IEnumerable(Of Parser.Token)) As Boolean
        ' The list always holds the ids of the previous three tokens, oldest first. It starts as
        ' three zeros, so the first tokens are compared against 0.
        Dim aTokens As New List(Of Integer)(New Integer(3 - 1) {})
        For Each token In Tokens
            ' A token with Id 42 counts when the token just before it has Id 288, 46 or 44. It
            ' does not count when the three tokens before it are, in order, 238, 40 and 288. For
            ' example, the window [5, 7, 288] followed by 42 returns True, while [238, 40, 288]
            ' followed by 42 does not.
            If token.Id = 42 AndAlso Common.IsIn(aTokens(2), 288, 46, 44) AndAlso (aTokens(0) <> 238 OrElse aTokens(1) <> 40 OrElse aTokens(2) <> 288) Then
                'Found a wildcard, return True
                Return True
            End If
            ' The oldest id is removed and the current one is appended, so the window slides by
            ' one token on each pass.
            aTokens.RemoveAt(0)
            aTokens.Add(token.Id)
        Next
        Return False
    End Function
    ''' <summary>
    ''' Parses a single SQL text and applies the same significance and Id 945 filter as
    ''' IsSQLEquivalent before the shared window scan. This keeps both entry points counting the
    ''' same tokens.
    ''' </summary>
    Private Shared Function SQLContainsWildcard(SQL As String) As Boolean
        Dim tokens As IEnumerable(Of Parser.Token)

        Dim def = Parser.Parser.Parse(SQL).Script


        Dim expectedTokens As Integer = 945
        tokens = def.Tokens.Where(Function(t) t.IsSignificant AndAlso t.Id <> expectedTokens)
        Return SQLContainsWildcard(tokens)
    End Function
#End Region

End Class
End Namespace
