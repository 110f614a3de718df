' Backs up, restores, attaches, detaches and drops the company's SQL Server database through SMO,
' and locates its data, log and backup files. Most public members get a fresh SMO server from
' GetSmoServer, and the standard-directory helpers fill in any path the caller leaves blank.
' Backup and restore progress arrives through the m_oBackup and m_oRestore event handlers and is
' passed on as StatusLog events. A backup's completion also shrinks that database's log and clears
' m_strBackupDatabase. The file also holds the verify lock file, view rebuilding, system-table
' merging and defaults for custom checkbox fields.
Imports System.Data.SqlClient

Imports ACCTivateApp.ACCTivateAppInterfaces
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Namespace ACCTivateApp.ACCTivate
Partial Public Class DBVerify
  Implements IDBVerifyEventHookup
  Implements IDBVerify

  ''' <summary>
  ''' Raised for backup and restore progress and completion: 100 percent on Complete, otherwise the
  ''' percent SMO reports.
  ''' </summary>
  Public Event StatusLog As StatusLogEventHandler Implements IDBVerifyEventHookup.StatusLog

  ''' <summary>
  ''' Maps SMO failures to ACCTivateException: an inner SmoException whose message contains " 112("
  ''' gets code vbObjectError + 3202, " 3(" gets vbObjectError + 3201, and any other gets no code. A
  ''' failure with no inner SmoException keeps the whole message chain.
  ''' </summary>
  Private Sub IDBVerify_BackupSQLDatabase(ByRef BackupDir As String, ByRef BackupFile As String, ByVal BackupDesc As String, ByVal Overwrite As Boolean, Optional ByVal MaxSets As Integer = -1) Implements IDBVerify.BackupSQLDatabase
    Try
      BackupSQLDatabase(BackupDir, BackupFile, BackupDesc, Overwrite, MaxSets)
    Catch ex As Microsoft.SqlServer.Management.Smo.FailedOperationException
      ' Only the inner exception's text is searched, so the outer wrapper message never affects
      ' the code chosen.
      If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is Microsoft.SqlServer.Management.Smo.SmoException Then
        Dim innerSmoEx As Microsoft.SqlServer.Management.Smo.SmoException = ex.InnerException
        If innerSmoEx.Message.Contains(" 112(") Then
          Throw New ACCTivateException(innerSmoEx.Message, vbObjectError + 3202)

        ElseIf innerSmoEx.Message.Contains(" 3(") Then
          Throw New ACCTivateException(innerSmoEx.Message, vbObjectError + 3201)

        Else
          Throw New ACCTivateException(innerSmoEx.Message)
        End If

      Else
        Throw New ACCTivateException(GetAllExceptionMessages(ex, " --> "), ex.InnerException)
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Shrinks the first log file of the named database and then disconnects the server connection it
  ''' opened.
  ''' </summary>
  Private Sub ShrinkSQLLog(ByVal Database As String)
    Dim oServer As Server = GetSmoServer()

    ' On servers with major version 9 or lower, a log backup with truncation is run before the
    ' shrink. Newer servers go straight to the shrink.
    If oServer.VersionMajor <= 9 Then
      Dim oBackup As New Backup
      oBackup.Database = Database
      oBackup.Action = BackupActionType.Log
      oBackup.LogTruncation = BackupTruncateLogType.Truncate
      oBackup.SqlBackup(oServer)
    End If
    ' Only LogFiles(0) is shrunk, so a database with several log files has just its first one
    ' reduced. The target size is 0.
    oServer.Databases(Database).LogFiles(0).Shrink(0, ShrinkMethod.Default)

    oServer.ConnectionContext.Disconnect()
  End Sub

  ''' <summary>
  ''' Restores the company database from a backup set, replacing any existing copy. BackupFile
  ''' defaults to "&lt;database&gt;.bkf" in the standard backup directory, and a bare filename is
  ''' also placed there. Position picks the backup set inside the file.
  ''' </summary>
  Public Sub RestoreSQLDatabase(ByVal BackupFile As String, ByVal DataDir As String, ByVal Position As Integer) Implements IDBVerify.RestoreSQLDatabase

    Dim oServer As Server = GetSmoServer()
    ' A timeout of 0 means no limit, so long restores are not cut off.
    oServer.ConnectionContext.StatementTimeout = 0
    If BackupFile = "" Then
      BackupFile = m_CII.ACCTivateDatabaseName & ".bkf"
    End If
    If Not BackupFile.Contains(IO.Path.DirectorySeparatorChar) Then
      BackupFile = IO.Path.Combine(GetStandardBackupDir(), BackupFile)
    End If
    ' The data directory is resolved in order: where the existing database's primary file lives,
    ' then the server's default data path, then master's directory.
    If DataDir.IsEmpty() Then
      If DatabaseExists(m_CII.ACCTivateDatabaseName) Then
        DataDir = IO.Path.GetDirectoryName(oServer.Databases(m_CII.ACCTivateDatabaseName).FileGroups("PRIMARY").Files(0).FileName)
      End If
      If DataDir.IsEmpty Then
        DataDir = oServer.DefaultFile
      End If
      If DataDir = "" Then
        DataDir = IO.Path.GetDirectoryName(oServer.Databases("master").FileGroups("PRIMARY").Files(0).FileName)
      End If
      oServer.ConnectionContext.Disconnect()
    End If

    ' Pooled connections are cleared before the restore so they do not keep sessions open on the
    ' database being replaced.
    SqlConnection.ClearAllPools()      'to make sure this database has available connections

    ' The restore is stored in the m_oRestore field so its events reach oRestore_Complete and
    ' oRestore_PercentComplete.
    m_oRestore = New Microsoft.SqlServer.Management.Smo.Restore()
    With m_oRestore
      .Devices.AddDevice(BackupFile, DeviceType.File)

      ' DETERMINE WHERE TO RELOCATE DATA AND LOG FILES
      Dim fl As DataTable = .ReadFileList(oServer)

      ' Counters number each extra file of a kind, so names stay unique inside DataDir.
      Dim iMDFCount As Integer = 0
      Dim iLDFCount As Integer = 0

      Dim strLogicalFileName As String
      Dim strNewFileName As String

      For Each oRow As DataRow In fl.Rows
        strLogicalFileName = CStr(oRow("LogicalName"))

        strNewFileName = ""
        Select Case CStr(oRow("Type"))
          Case "D"   ' data
            iMDFCount += 1
            ' Example: for database "Sales" with two data files and one log file, the files become
            ' Sales_Data.mdf, Sales_Data2.mdf and Sales_Log.ldf. Only the first of each kind gets
            ' no number.
            strNewFileName = IO.Path.Combine(DataDir, String.Format("{0}_Data{1}.mdf", m_CII.ACCTivateDatabaseName, If(iMDFCount = 1, "", iMDFCount.ToString)))
          Case "L"
            iLDFCount += 1
            ' LOG
            strNewFileName = IO.Path.Combine(DataDir, String.Format("{0}_Log{1}.ldf", m_CII.ACCTivateDatabaseName, If(iLDFCount = 1, "", iLDFCount.ToString)))
        End Select

        ' Rows of any type other than "D" or "L" get no relocation entry and restore to the paths
        ' stored in the backup.
        If strNewFileName <> "" Then
          .RelocateFiles.Add(New RelocateFile(strLogicalFileName, strNewFileName))
        End If
      Next

      .Database = m_CII.ACCTivateDatabaseName
      .ReplaceDatabase = True
      ' Asks SMO to raise PercentComplete at 5 percent steps, which the handler forwards as
      ' StatusLog.
      .PercentCompleteNotification = 5
      .FileNumber = Position
      .SqlRestore(oServer)
    End With

  End Sub

  ''' <summary>
  ''' Lists the backup sets in a file as IBackupHeader entries. BackupFile is resolved the same way
  ''' as in RestoreSQLDatabase. A missing file yields an empty array instead of an error.
  ''' </summary>
  Public Sub ReadBackupHeader(ByVal BackupFile As String, ByRef BackupHeader() As IBackupHeader) Implements IDBVerify.ReadBackupHeader
    Dim oServer As Server = GetSmoServer()
    Dim aList As New List(Of IBackupHeader)
    If BackupFile = "" Then BackupFile = IO.Path.Combine(m_CII.ACCTivateDatabaseName & ".bkf")
    If Not BackupFile.Contains(IO.Path.DirectorySeparatorChar) Then
      BackupFile = IO.Path.Combine(GetStandardBackupDir(), BackupFile)
    End If

    Dim smoRestore As New Microsoft.SqlServer.Management.Smo.Restore()
    With smoRestore
      .Devices.AddDevice(BackupFile, DeviceType.File)

      Dim dt As DataTable = Nothing
      Try
        dt = .ReadBackupHeader(oServer)
      Catch exefe As ExecutionFailureException
        If TypeOf exefe.InnerException Is SqlClient.SqlException Then
          Dim SQLEx As SqlClient.SqlException = exefe.InnerException
          Select Case SQLEx.Number
            ' Error 3201 gives an empty result only when the message also says the file cannot be
            ' found. Any other SQL error is rethrown with code vbObjectError plus the SQL error
            ' number.
            Case 3201   ' File does not exist
              If SQLEx.Message.ContainsThis("system cannot find the file", True) Then
                BackupHeader = aList.ToArray
                Return
              End If
          End Select
          Throw New ACCTivateException(SQLEx.Message, SQLEx, vbObjectError + SQLEx.Number)
        Else
          ' Failures not caused by a SqlException keep the full message chain joined with " --> ".
          Throw New ACCTivateException(GetAllExceptionMessages(exefe, " --> "), exefe.InnerException)
        End If
      End Try
      For Each oRow As DataRow In dt.Rows
        Dim newBackupHeader As New BackupHeader
        newBackupHeader.Position = CInt(oRow("Position"))
        newBackupHeader.BackupDescription = DefaultIfNull(oRow("BackupDescription"), "")
        ' The start date falls back to the end date when the start column is absent or null, and
        ' to a fixed fallback date when both are unusable, so every header has a date.
        If oRow.HasField("BackupStartDate") AndAlso oRow.IsNull("BackupStartDate").IsFalse Then
          newBackupHeader.BackupStartDate = CDate(oRow("BackupStartDate"))
        ElseIf oRow.HasField("BackupEndDate") AndAlso oRow.IsNull("BackupEndDate").IsFalse Then
          newBackupHeader.BackupStartDate = CDate(oRow("BackupEndDate"))
        Else
          newBackupHeader.BackupStartDate = CDate("1901-01-01")
        End If
        newBackupHeader.DatabaseName = oRow("DatabaseName").ToString
        aList.Add(newBackupHeader)
      Next
    End With
    BackupHeader = aList.ToArray
  End Sub

  ''' <summary>
  ''' Ends every session on the database before dropping it, since the drop fails while connections
  ''' are open. Any error is rethrown with the full message chain.
  ''' </summary>
  Public Sub DropSQLDatabase(ByVal ServerID As String, ByVal DatabaseName As String) Implements IDBVerify.DropSQLDatabase
    Try
      Dim oServer As Server = GetSmoServer(ServerID)

      oServer.KillAllProcesses(DatabaseName)
      oServer.Databases(DatabaseName).Drop()
    Catch ex As Exception
      Throw New ACCTivateException(GetAllExceptionMessages(ex, " --> "), ex.InnerException)
    End Try
  End Sub

  ''' <summary>
  ''' After a backup finishes, the log of the database just backed up is shrunk and the name is
  ''' cleared before the completion status is raised.
  ''' </summary>
  Private Sub oBackup_Complete(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Common.ServerMessageEventArgs) Handles m_oBackup.Complete
    ShrinkSQLLog(m_strBackupDatabase)
    m_strBackupDatabase = ""

    RaiseEvent StatusLog(DBVStatusTypes.Backup, 0, "", e.Error.Message, 100)
  End Sub

  ''' <summary>
  ''' Forwards backup progress as a StatusLog event with the percent SMO reports.
  ''' </summary>
  Private Sub oBackup_PercentComplete(ByVal sender As Object, ByVal e As PercentCompleteEventArgs) Handles m_oBackup.PercentComplete
    RaiseEvent StatusLog(DBVStatusTypes.Backup, 0, "", e.Message, e.Percent)
  End Sub

  ''' <summary>
  ''' Reports restore completion as 100 percent, carrying the server's completion message.
  ''' </summary>
  Private Sub oRestore_Complete(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Common.ServerMessageEventArgs) Handles m_oRestore.Complete
    RaiseEvent StatusLog(DBVStatusTypes.Restore, 0, "", e.Error.Message, 100)
  End Sub

  ''' <summary>
  ''' Forwards restore progress as a StatusLog event with the percent SMO reports.
  ''' </summary>
  Private Sub oRestore_PercentComplete(ByVal sender As Object, ByVal e As PercentCompleteEventArgs) Handles m_oRestore.PercentComplete
    RaiseEvent StatusLog(DBVStatusTypes.Restore, 0, "", e.Message, e.Percent)
  End Sub

  ''' <summary>
  ''' Returns the server's default data path, or the directory holding master's primary data file
  ''' when no default is set.
  ''' </summary>
  Public Function GetStandardDataDir() As String Implements IDBVerify.GetStandardDataDir
    Dim oServer As Server = GetSmoServer()
    Dim StandardBackupDir As String = oServer.DefaultFile
    If StandardBackupDir.IsNotEmpty Then
      Return StandardBackupDir
    Else
      ' Unlike the default path, this value is a full filename, so only its directory is returned.
      StandardBackupDir = oServer.Databases("master").FileGroups("PRIMARY").Files(0).FileName
      Return IO.Path.GetDirectoryName(StandardBackupDir)
    End If
  End Function

  ''' <summary>
  ''' Accepted spellings for data files. Any other value, such as "ldf" or "log", is treated as a
  ''' log file type.
  ''' </summary>
  Private Function IsDataFileType(ByVal FileType As String) As Boolean
    Return FileType.IsIn("0", "mdf", "data", "rows")
  End Function

  ''' <summary>
  ''' Returns the single file found for a database and file type. Zero matches throw "No data file
  ''' found for X" and two or more throw "Multiple log files found for X", choosing data or log from
  ''' FileType.
  ''' </summary>
  Private Function DatabaseFileExists(ByVal smoServer As Server, ByVal DatabaseName As String, ByVal FileType As String) As String
    Dim stcDBCFilenames As Specialized.StringCollection = GetDatabaseFilenames(smoServer, DatabaseName, FileType)

    Select Case stcDBCFilenames.Count
      Case 0
        Throw New ACCTivateException("{0} {1} file{2} found for {3}".FormatWith("No", If(IsDataFileType(FileType), "data", "log"), "", DatabaseName))
      Case 1
        Return stcDBCFilenames(0)
      Case Else
        Throw New ACCTivateException("{0} {1} file{2} found for {3}".FormatWith("Multiple", If(IsDataFileType(FileType), "data", "log"), "s", DatabaseName))
    End Select
  End Function

  ' Get a list of database filenames
  ' ServerID - The server id
  ' DatabaseName - The name of the database 
  ' FileType - The data file type "data" or "log"
  ' Returns a list of files from the server.  
  Public Function GetDatabaseFilenames(ByVal ServerID As String, ByVal DatabaseName As String, ByVal FileType As String) As String()
    ' Public overload that opens the server by ServerID and returns the names as an array.
    Dim smoServer As Server = GetSmoServer(ServerID)

    Return GetDatabaseFilenames(smoServer, DatabaseName, FileType).ToArray(Of String)
  End Function

  ''' <summary>
  ''' For an attached database, returns the files of the first filegroup or all log files. Otherwise
  ''' it probes standard names in the server's default data or log path and stops at the first
  ''' candidate that yields any file.
  ''' </summary>
  Private Function GetDatabaseFilenames(ByVal smoServer As Server, ByVal DatabaseName As String, ByVal FileType As String) As Specialized.StringCollection
    Dim bIsDataFileType As Boolean = IsDataFileType(FileType)
    Dim stcRVal As New Specialized.StringCollection

    ' if the database exists then get a list of all the data and log file names
    If DatabaseExists(DatabaseName, smoServer) = True Then
      If bIsDataFileType Then
        ' check all files in primary data group (0)
        For Each df As DataFile In smoServer.Databases(DatabaseName).FileGroups(0).Files
          stcRVal.Add(df.FileName)
        Next
      Else
        For Each lf As LogFile In smoServer.Databases(DatabaseName).LogFiles
          stcRVal.Add(lf.FileName)
        Next
      End If
    Else
      ' The database isn't on the server, so look for detached files at the standard locations.

      Dim strStandardExtn As String() = If(bIsDataFileType, {"{0}.mdf", "{0}_Data.mdf"}, {"{0}.ldf", "{0}_Log.ldf", "{0}_Log.mdf"})
      ' Example: for a log lookup of "Sales", the probes are Sales.ldf, Sales_Log.ldf and
      ' Sales_Log.mdf inside DefaultLog, in that order.
      Dim strDefaultStandardPath As String = If(bIsDataFileType, smoServer.DefaultFile, smoServer.DefaultLog)

      For Each strProbableFilenameFormat As String In strStandardExtn
        Dim strProbableFilename As String = IO.Path.Combine(strDefaultStandardPath, strProbableFilenameFormat.FormatWith(DatabaseName))

        Try
          If FileExists(smoServer, strProbableFilename) Then
            stcRVal.Add(strProbableFilename)
          ElseIf bIsDataFileType Then
            ' When the probed file is not there, the detached-file enumeration result replaces the
            ' whole collection instead of being added to it.
            stcRVal = smoServer.EnumDetachedDatabaseFiles(strProbableFilename)
          Else
            stcRVal = smoServer.EnumDetachedLogFiles(strProbableFilename)
          End If
        Catch ex As Exception ' A file that can't be read doesn't stop the search.
        End Try

        ' The first probe that produces any name ends the search, so later name patterns are never
        ' tried.
        If stcRVal.Count > 0 Then
          Exit For
        End If
      Next
    End If

    Return stcRVal
  End Function

  ''' <summary>
  ''' Opens a server with no statement timeout and checks it for the database name.
  ''' </summary>
  Public Function DatabaseExists(ByVal DatabaseName As String) As Boolean Implements IDBVerify.DatabaseExists
    Dim smoServer As Server = GetSmoServer()

    smoServer.ConnectionContext.StatementTimeout = 0

    Return DatabaseExists(DatabaseName, smoServer)
  End Function

  ''' <summary>
  ''' Scans every database on the server and compares names with IsEqual, its flag set to true,
  ''' instead of indexing the collection by name.
  ''' </summary>
  Public Function DatabaseExists(ByVal DatabaseName As String, ByVal smoServer As Server) As Boolean
    For Each smoDB As Database In smoServer.Databases
      If smoDB.Name.IsEqual(DatabaseName, True) Then
        Return True
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' Asks the server, through xp_fileexist, whether a path exists as seen from the server machine,
  ''' not the client. An empty name or any failure returns False.
  ''' </summary>
  Private Function FileExists(ByVal smoServer As Server, ByVal FileName As String) As Boolean
    Dim strSQL As String

    Try
      If FileName.IsEmpty() Then Throw New ArgumentNullException("Argument 'FileName' missing.")

      strSQL = "DECLARE @Result INTEGER;EXEC [master].[dbo].[xp_fileexist] " & FileName.DBQuote(True) & ", @Result OUTPUT;SELECT @Result"
      ' The single SELECT returns @Result, which xp_fileexist sets to 1 when the path exists. It
      ' is converted with False as the fallback.
      FileExists = CStr2(smoServer.ConnectionContext.ExecuteScalar(strSQL)).AsBoolean(False, False)
    Catch ex As Exception
      FileExists = False
    End Try
  End Function

  ' Attach the database based on the filename provided
  ' Note: If a filename is not given for the data and log files they will be searched for.
  ' DatabaseName - The name of the database
  ' Filename - The filename of the database
  ' LogFileName - The filename of the log file
  ' Returns true if successfull
  Public Function AttachDatabase(ByVal DatabaseName As String, ByVal FileName As String, ByVal LogFileName As String) As Boolean Implements IDBVerify.AttachDatabase
    ' Both an empty filename and an existing database name are rejected with code vbObjectError +
    ' 3203.
    If FileName.IsEmpty Then
      Throw New ACCTivateException("No file provided for AttachDatabase.", vbObjectError + 3203)
    End If
    Dim stcFiles As New Specialized.StringCollection
    Dim DataPath As String = IO.Path.GetDirectoryName(FileName)
    Dim oServer As Server = GetSmoServer()
    Dim SearchForDBF As Boolean = False

    ' Don't attach to an existing database
    If DatabaseExists(DatabaseName, oServer) Then
      Throw New ACCTivateException(DatabaseName.QuotedText("""", False, False) & " already exists on server.", vbObjectError + 3203)
    End If

    ' IO.File.Exists checks the path from this machine. A file not visible here is searched for on
    ' the server instead, and that skips the attribute handling below.
    If IO.File.Exists(FileName).IsFalse Then
      FileName = DatabaseFileExists(oServer, DatabaseName, "mdf")
      SearchForDBF = True
    End If

    If IO.File.Exists(LogFileName).IsFalse Then
      LogFileName = DatabaseFileExists(oServer, DatabaseName, "ldf")
      SearchForDBF = True
    End If

    ' Attributes are only touched when both files were visible locally. A compressed folder aborts
    ' with code vbObjectError + 3204, and read-only flags are cleared on the folder and both
    ' files.
    If SearchForDBF.IsFalse Then
      Dim myFolder As New System.IO.DirectoryInfo(DataPath)
      If (myFolder.Attributes And System.IO.FileAttributes.Compressed) = System.IO.FileAttributes.Compressed Then
        Throw New ACCTivateException("Unable to attach " & DatabaseName.QuotedText("""", False, False) & "." & vbCrLf & "Folder is compressed and must be uncompressed.", vbObjectError + 3204)

      Else
        If (myFolder.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
          myFolder.Attributes = (myFolder.Attributes And (Not System.IO.FileAttributes.ReadOnly))
        End If
        myFolder = Nothing
        Dim myFile As New System.IO.FileInfo(FileName)
        ' Clear the read-only attribute if it is set.
        If (myFile.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
          myFile.Attributes = (myFile.Attributes And (Not System.IO.FileAttributes.ReadOnly))
        End If
        myFile = Nothing
        If LogFileName.IsNotEmpty AndAlso System.IO.File.Exists(LogFileName) Then
          Dim myLogFile As New System.IO.FileInfo(LogFileName)
          ' Clear the read-only attribute if it is set.
          If (myLogFile.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
            myLogFile.Attributes = (myLogFile.Attributes And (Not System.IO.FileAttributes.ReadOnly))
          End If
          myLogFile = Nothing
        End If
      End If
    End If

    ' Build up the file collection
    stcFiles.Add(FileName)
    ' The log file is always passed. RebuildLog lets the server attach the data file even when the
    ' log cannot be used.
    stcFiles.Add(LogFileName)
    Try
      oServer.AttachDatabase(DatabaseName, stcFiles, AttachOptions.RebuildLog)
      Return True
    Catch ex As Exception
      Dim exMessage As String = GetAllExceptionMessages(ex, vbCrLf & vbCrLf & " --> ")
      ' An access-denied failure is rewritten into a hint about SQL Server's rights to the folder.
      ' Other failures keep the full message chain.
      If exMessage.ContainsThis("Error 5(Access Is denied.)", True) Then
        exMessage = ("Attach failed with an {0} message." & vbCrLf & vbCrLf & "Check that SQL Server has the proper permissions to access the file's location.").FormatWith("Error 5(Access Is denied.)".QuotedText("""", False, False))
      End If
      Throw New ACCTivateException(exMessage)
    End Try
  End Function

  ''' <summary>
  ''' Returns True after detaching. A missing database throws with code vbObjectError + 3203, and
  ''' SMO operation failures are rethrown with their message chain.
  ''' </summary>
  Public Function DetachDatabase(ByVal DatabaseName As String) As Boolean Implements IDBVerify.DetachDatabase
    ' Detach the database
    Try
      Dim oServer As Server = GetSmoServer()
      oServer.ConnectionContext.StatementTimeout = 0

      If DatabaseExists(DatabaseName, oServer) Then
        With oServer.Databases(DatabaseName)
          ' Sessions are killed and the database set to single-user with immediate rollback, so
          ' the detach does not wait on open transactions.
          oServer.KillAllProcesses(.Name)
          .DatabaseOptions.UserAccess = DatabaseUserAccess.Single
          .Alter(TerminationClause.RollbackTransactionsImmediately)
          ' The second argument asks SMO to update statistics before detaching.
          oServer.DetachDatabase(DatabaseName, True)
        End With
        Return True
      Else
        Throw New ACCTivateException(DatabaseName.QuotedText("""", False, False) & " not found on server.", vbObjectError + 3203)
      End If
    Catch ex As FailedOperationException
      Throw New ACCTivateException(GetAllExceptionMessages(ex, " --> "))
    End Try
  End Function

  'Upgrade the Acctivate tables
  Private Sub MergeTables(ByVal cnDB As SqlConnection, ByVal cnTemplate As OleDb.OleDbConnection)
    ' Merge these system tables ----------------------------------------------------------
    MergeTable(cnDB, cnTemplate, "tbAccess", False, False, "", "ID", Nothing)
    ' Each system table is merged or copied from the template connection in this fixed order. The
    ' arguments are passed to MergeTable and CopyTable as given.
    CopyTable(cnDB, cnTemplate, "tbAddrCountries", False)
    CopyTable(cnDB, cnTemplate, "tbAddrStates", False)
    MergeTable(cnDB, cnTemplate, "tbCarrier", False, False, "", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbCarrierBillingOptions", False, False, "", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbCarrierInsuranceOptions", False, False, "", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbCarrierService", False, False, "", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbCarrierVoidOptions", False, False, "", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbNumbers", False, False, "", "", Nothing)
    ' The predicate is true only for rows whose System column is false.
    MergeTable(cnDB, cnTemplate, "tbPresentationFilter", False, False, "*", "", Function(row As DataRowView) Not CBool(row("System")))
    MergeTable(cnDB, cnTemplate, "tbProductControlType", False, False, "", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbProductCostMethod", False, False, "Description,LotSerialNumbered,Standard", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbShipVia", False, False, "", "ShipVia", Nothing)
    MergeTable(cnDB, cnTemplate, "tbSystemOption", False, False, "", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbOrderWorkFlowStatus", False, False, "", "", Nothing)

    CopyTable(cnDB, cnTemplate, "tbWorkFlowStatus", False)

    MergeTable(cnDB, cnTemplate, "tbProductionWorkflowStatus", False, False, "", "", Nothing)
    MergeTable(cnDB, cnTemplate, "tbReportDocumentType", False, False, "Hidden", "", Nothing)

    ' Copy the handheld tables table over.
    CopyTable(cnDB, cnTemplate, "tbHandheldDocument", False)
    CopyTable(cnDB, cnTemplate, "tbHandheldModule", False)

    CopyTable(cnDB, cnTemplate, "tbDimensionChoices", False)
    CopyTable(cnDB, cnTemplate, "tbDimensionType", False)
  End Sub

  Public Function InstallDataDirectory() As String Implements IDBVerify.InstallDataDirectory
    Dim smoServer As Server = GetSmoServer()
    ' Returns the server's install data directory passed through MakeNotEmpty.
    Return smoServer.InstallDataDirectory.MakeNotEmpty
  End Function

  ''' <summary>
  ''' Uses the server's configured backup directory, or else a Backup folder next to master's data
  ''' folder.
  ''' </summary>
  Public Function GetStandardBackupDir() As String Implements IDBVerify.GetStandardBackupDir
    Dim smoServer As Server = GetSmoServer()
    If smoServer.BackupDirectory <> "" Then Return smoServer.BackupDirectory
    Dim DataDir As String = smoServer.Databases("master").FileGroups("PRIMARY").Files(0).FileName
    Return MasterMDFToBackupDir(DataDir)
  End Function

  ''' <summary>
  ''' Get the backup directory from the path of the master data file
  ''' </summary>
  Private Shared Function MasterMDFToBackupDir(ByVal MasterMDF As String) As String
    Dim DataDir As String = IO.Path.GetDirectoryName(MasterMDF)
    ' Example: master at D:\SQL\DATA\master.mdf gives D:\SQL\DATA, whose parent plus "Backup" is
    ' D:\SQL\Backup.
    Return IO.Path.Combine(IO.Path.GetDirectoryName(DataDir), "Backup")
  End Function

  ''' <summary>
  ''' Takes or releases the verify lock file "Verify_&lt;database&gt;.lck" in the data path. A
  ''' second take while the stream is held, or a release when none is held, does nothing.
  ''' </summary>
  Private Sub SetVerifyInProgress(ByVal Verify As Boolean)
    ' With no company selected, the lock name uses "Acctivate" in place of a company database
    ' name.
    Dim strACCTivateDBName As String = If(m_CompanyID = "", "Acctivate", m_CII.ACCTivateDatabaseName)
    Dim strLockFileName As String = IO.Path.Combine(m_ApplicationConfig.ACCTivateDataPath, "Verify_" & strACCTivateDBName & ".lck")

    If m_LockFileStream Is Nothing AndAlso Verify Then
      Try
        ' DeleteOnClose means that when this file handle is closed OR when the owning process dies the file will be auto deleted on the file system.
        m_LockFileStream = New IO.FileStream(strLockFileName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read, 64, IO.FileOptions.DeleteOnClose)
      Catch ex As Exception
        ' FileShare.Read on a holder's stream blocks any other writer, so a second process opening
        ' the same lock fails here with code vbObjectError + 512.
        Throw New ACCTivateException("Could not lock {0}".FormatWith(strLockFileName), ex, vbObjectError + 512)
      End Try

      ' The machine name is written so other processes, which may still read the file, can see who
      ' holds the lock.
      Dim bLogMsg As Byte() = System.Text.Encoding.UTF8.GetBytes(Environment.MachineName)
      m_LockFileStream.Write(bLogMsg, 0, bLogMsg.Length)
      m_LockFileStream.Flush()  ' Tells the O/S to save this immediately.  Very important.

    ElseIf m_LockFileStream IsNot Nothing AndAlso Verify.IsFalse Then
      ' Disposing the stream removes the file because of DeleteOnClose.
      m_LockFileStream.Dispose()
      m_LockFileStream = Nothing

    End If
  End Sub

  ''' <summary>
  '''   Rebuild all of the views in the Acctivate database that contain Custom Fields and/or the possibly serval 
  '''   "Wildcard SELECT FOR" syntax that may/will add new fields that the application's views doesn't know about,
  '''   e.g. stored in the views template file.
  ''' </summary>
  Public Sub RebuildViews()
    ' Reads the template INI into sections of name/SQL pairs. With no "[Views]" section, nothing
    ' is rebuilt.
    Dim ViewSQL As Dictionary(Of String, List(Of String())) = ApplicationConfiguration.LoadINItoDictionary(m_TemplatePath)

    If Not ViewSQL.ContainsKey("[Views]") Then
      Return
    End If

    Dim ViewList As List(Of String()) = ViewSQL("[Views]")

    Using cn As New SqlClient.SqlConnection(m_DBConnect)
      cn.Open()
      For Each CurrentView As String() In ViewList
        Dim strViewName As String = CurrentView(0)
        Dim strViewSQL As String = CurrentView(1)

        ' Skip if cannot secure information...
        If strViewName.Contains("(") OrElse strViewSQL.StartsWith("WITH SCHEMABINDING ") Then
          Continue For
        End If

        ' Only views with custom-field placeholders or wildcard selects are rebuilt, because only
        ' their column lists can change. Each one is expanded before the transaction starts.
        If strViewSQL.Contains("{{CustomFields_") OrElse SQLContainsWildcard(strViewSQL) Then
          Dim strCreateSQL As String = "CREATE VIEW [" & strViewName & "] AS " & ExpandViewSQL(m_DBConnect, strViewName, strViewSQL)
          Using tx As SqlClient.SqlTransaction = cn.BeginTransaction()
            Try
              ' Try to drop it...
              Using cmd As New SqlClient.SqlCommand("IF OBJECT_ID(@ViewName, 'V') IS NOT NULL DROP VIEW [" & strViewName & "]", cn, tx)
                cmd.Parameters.AddWithValue("@ViewName", "[" & strViewName & "]")
                cmd.ExecuteNonQuery()
              End Using

              ' then recreate it.
              Using cmd As New SqlClient.SqlCommand(strCreateSQL, cn, tx)
                cmd.ExecuteNonQuery()
              End Using
              tx.Commit()
            Catch ex As SqlClient.SqlException
              ' The uncommitted transaction is rolled back on dispose, keeping the existing view.
              SendStatus(DBVStatusTypes.ErrorType, DBVObjectTypes.DBVView, strViewName, ex.Message)
            End Try
          End Using
        End If
      Next
    End Using
  End Sub

  ''' <summary>
  '''   Finds Yes/No fields without a default value in particular tables and adds them and sets the existing values.
  '''   Custom Fields that store their values in an association table have no Yes/No field in the underlying
  '''   table and are skipped.
  ''' </summary>
  Private Sub CheckCustomBitFieldDefaults()
    ' Check for possible Yes/No fields without a default value...  
    Using ds As DataSet = m_oDB.ExecuteWithResults("SELECT [TableName],[FieldName] FROM [dbo].[tbCustomField] WHERE [FieldType]='checkbox'")
      ' Each checkbox custom field maps to a column named with a leading underscore, e.g.
      ' TableName tbCustomer and FieldName Active checks tbCustomer._Active.
      For Each row As DataRow In ds.Tables(0).Rows
        Dim CFTableName As String = row.Field(Of String)("TableName")
        Dim CFFieldName As String = "_" & row.Field(Of String)("FieldName")
        Dim FullCFTableName As String = CFTableName & "." & CFFieldName

        SendStatus(DBVStatusTypes.Verifying, DBVObjectTypes.Column, FullCFTableName, "")

        Dim oTable As Table = m_oDB.Tables(CFTableName)
        Dim oColumn As Column = oTable.Columns(CFFieldName)
        ' A missing column, such as one stored in an association table, or one that already has a
        ' default is left alone.
        If oColumn IsNot Nothing AndAlso oColumn.DefaultConstraint Is Nothing Then
          Try
            SendStatus(DBVStatusTypes.Creating, DBVObjectTypes.Column, FullCFTableName, "Default Value (0)")
            Dim dc As DefaultConstraint = oColumn.AddDefaultConstraint()
            dc.Text = "0"
            dc.Create()
            dc = Nothing
            ' The default only affects new rows, so existing nulls are set to 0 separately.
            m_oDB.ExecuteNonQuery(String.Format("UPDATE [{0}] SET [{1}]=0 WHERE [{1}] IS NULL", CFTableName, CFFieldName))
          Catch ex1 As Exception
            ' A failure is reported for this column only, and the loop moves on to the next field.
            SendStatus(DBVStatusTypes.NA, DBVObjectTypes.Column, FullCFTableName, ex1.Message)
          End Try
        End If
      Next
    End Using
  End Sub

End Class
End Namespace
