Imports System.Data.SqlClient
Imports System.Linq
Imports ADODB.CommandTypeEnum

Namespace ACCTivateApp.ACCTivate
  Public Class Connections
    Implements IDisposable, ACCTivateApp.ACCTivateAppInterfaces.IConnections

#Region "Local Variables..."
    ''' <summary>
    ''' Nesting depth of BeginTransaction calls; 0 means no SqlTransaction is open. BeginTransaction
    ''' raises it, CommitTransaction and RollbackTransaction lower it, and only the call that brings
    ''' it back to 0 acts on the SqlTransaction.
    ''' </summary>
    Private m_TransactionOpenCount As Integer
    ''' <summary>
    ''' Set by any inner rollback and by Close; once set, the outermost Commit rolls back instead of
    ''' committing. Only a new outermost BeginTransaction clears it.
    ''' </summary>
    Private m_TransactionCanceled As Boolean
    ''' <summary>
    ''' Opens all three connections and supplies the Application whose ReturnRS, RunSQLReturnScalar
    ''' and Execute helpers do the actual database work.
    ''' </summary>
    Private m_CompanyConnectionInformation As CompanyConnectionInformation

    Private m_ConnectionADODB As ADODB.Connection  'This ADODB Connection does NOT have Shape included in the connection string.
    Private m_ConnectionADODotNet As SqlClient.SqlConnection
    Private m_ConnectionADODBWithShape As ADODB.Connection  'This ADODB Connection has Shape inlcuded in the connection string.
    ''' <summary>
    ''' The one transaction shared by every nesting level; Nothing whenever the depth is 0.
    ''' </summary>
    Private m_TransactionADODotNet As SqlTransaction
    ''' <summary>
    ''' Cleared each time the outermost transaction ends, whether it committed or rolled back.
    ''' </summary>
    Private m_Cache As New Cache
    ''' <summary>
    ''' Set once by Close; it stops a second Close and keeps ConnectionADODBWithShape from opening a
    ''' new connection afterwards.
    ''' </summary>
    Private m_Closed As Boolean
    ''' <summary>
    ''' Used only when the SqlConnection is opened; the ADODB connections are opened without it.
    ''' </summary>
    Private ReadOnly m_ConnectionTimeout As Integer
#End Region

#Region "Connection Lifetime..."
    ''' <summary>
    ''' No connection is opened here; each one opens on the first use of its property.
    ''' </summary>
    Friend Sub New(ByVal CompanyConnectionInformation As CompanyConnectionInformation, ByVal ConnectionTimeout As Integer)
      m_CompanyConnectionInformation = CompanyConnectionInformation
      m_ConnectionTimeout = ConnectionTimeout
    End Sub

    Public Sub Close()
      If Not m_Closed Then
        Try
          ' With a transaction still open, its work is discarded. The depth drops to 0 and the
          ' canceled flag is set before the rollback runs.
          If Not Me.m_TransactionADODotNet Is Nothing Then
            m_TransactionOpenCount = 0
            m_TransactionCanceled = True

            m_TransactionADODotNet.Rollback()
          End If
        Finally
          ' The Finally block clears the transaction and closes the connections even when Rollback
          ' throws (the server may have ended the transaction already); the exception then
          ' propagates. Close runs at most once, because m_Closed is checked at the top and set here.
          m_TransactionADODotNet = Nothing
          ' Only connections that were actually opened are closed; the others are still Nothing.
          If m_ConnectionADODB IsNot Nothing Then m_ConnectionADODB.Close()
          If m_ConnectionADODBWithShape IsNot Nothing Then m_ConnectionADODBWithShape.Close()

          If Not Me.m_ConnectionADODotNet Is Nothing Then
            Me.m_ConnectionADODotNet.Close()
          End If
          m_Closed = True
        End Try
      End If
    End Sub
#End Region

    Public ReadOnly Property CompanyConnectionInformation() As CompanyConnectionInformation
      Get
        Return Me.m_CompanyConnectionInformation
      End Get
    End Property

    Public ReadOnly Property ConnectionADODB() As ADODB.Connection
      Get
        'NOTE: This ADODB Connection does NOT have a shape (call ConnectionADODBWithShape property if a shape
        'is needed).
        SyncLock Me
          ' SyncLock keeps two threads from both opening a connection on first use. If a
          ' transaction is already open, the new connection joins it at once, because
          ' BeginTransaction only reached connections that existed at that time.
          If m_ConnectionADODB Is Nothing Then
            m_ConnectionADODB = m_CompanyConnectionInformation.OpenDBConnectionADODBNoShape
            If m_TransactionADODotNet IsNot Nothing Then
              Common.CopyTransaction(ConnectionADODotNet, m_TransactionADODotNet, m_ConnectionADODB)
            End If
          End If
        End SyncLock

        Return Me.m_ConnectionADODB
      End Get
    End Property

    Public ReadOnly Property ConnectionADODBWithShape() As ADODB.Connection
      Get
        SyncLock Me
          ' After Close this never opens a new connection, so a caller gets Nothing if the shape
          ' connection was not used before Close.
          If m_ConnectionADODBWithShape Is Nothing AndAlso Not m_Closed Then
            m_ConnectionADODBWithShape = m_CompanyConnectionInformation.OpenDBConnectionADODB
            If m_TransactionADODotNet IsNot Nothing Then
              Common.CopyTransaction(ConnectionADODotNet, m_TransactionADODotNet, m_ConnectionADODBWithShape)
            End If
          End If
        End SyncLock

        Return Me.m_ConnectionADODBWithShape
      End Get
    End Property

    Public ReadOnly Property ConnectionADODotNet() As SqlClient.SqlConnection
      Get
        SyncLock Me
          If m_ConnectionADODotNet Is Nothing Then
            ' Opened with the timeout given to the constructor. The ADODB getters also go through
            ' this property when they join a transaction.
            m_ConnectionADODotNet = m_CompanyConnectionInformation.OpenDBConnectionADODotNet(m_ConnectionTimeout)
          End If
        End SyncLock

        Return Me.m_ConnectionADODotNet
      End Get
    End Property

    ''' <summary>
    ''' The CYMA GL tables are read through the connection without shape, as ReturnCYMARS does.
    ''' </summary>
    <CLSCompliant(False)> _
    Public ReadOnly Property ConnectionCYMAGLADODB() As ADODB.Connection
      Get
        Return Me.ConnectionADODB
      End Get
    End Property

    Public ReadOnly Property TransactionOpenCount() As Integer
      Get
        Return Me.m_TransactionOpenCount
      End Get
    End Property

    ''' <summary>
    ''' True until Close has run; Dispose calls Close, so it turns False then as well.
    ''' </summary>
    Public ReadOnly Property IsOpen() As Boolean
      Get
        Return Not m_Closed
      End Get
    End Property

    ''' <summary>
    ''' Example: the first call starts the SqlTransaction and sets the depth to 1. A nested call
    ''' only raises the depth to 2 and returns another Transaction over the same SqlTransaction.
    ''' </summary>
    Public Function BeginTransaction() As Transaction
      Dim Trans As Transaction
      Trans = New Transaction(Me)
      If m_TransactionOpenCount = 0 Then
        'Begin a transaction for the first call to BeginTransaction 
        m_TransactionCanceled = False
        ' Opens the SqlConnection if needed. ADODB connections that already exist are joined
        ' below; ones opened later join in their own getters.
        m_TransactionADODotNet = ConnectionADODotNet.BeginTransaction
        Try
          ' Tests the fields rather than the getters, so no ADODB connection is opened just to
          ' join the transaction.
          If Me.m_ConnectionADODB IsNot Nothing Then
            Common.CopyTransaction(ConnectionADODotNet, m_TransactionADODotNet, ConnectionADODB)
          End If

          If Me.m_ConnectionADODBWithShape IsNot Nothing Then
            Common.CopyTransaction(ConnectionADODotNet, m_TransactionADODotNet, m_ConnectionADODBWithShape)
          End If
        Catch ex As Exception
          ' If joining fails, the SqlTransaction is rolled back and cleared, and the count is not
          ' raised. Trans was never opened, so disposing it does nothing.
          m_TransactionADODotNet.Rollback()
          m_TransactionADODotNet = Nothing
          Common.PreserveStackTrace(ex)
          Throw
        End Try
      End If

      ' Reached only when the SqlTransaction exists, so a failed start leaves the depth unchanged.
      m_TransactionOpenCount = m_TransactionOpenCount + 1

      ' Marks the Transaction as open, so disposing it without Commit calls RollbackTransaction.
      Trans.Open()
      Return Trans
    End Function

    <CLSCompliant(False)> _
    Public Sub CopyTransaction(ByVal DestinationCn As ADODB.Connection)
      ' m_TransactionADODotNet is passed as it stands, so it is Nothing when no transaction is
      ' open.
      Common.CopyTransaction(ConnectionADODotNet, m_TransactionADODotNet, DestinationCn)
    End Sub

    ''' <summary>
    ''' Interface form of BeginTransaction; it returns the same Transaction object.
    ''' </summary>
    Private Function BeginTransaction_ITransaction() As ACCTivateAppInterfaces.ITransaction Implements ACCTivateAppInterfaces.IConnections.BeginTransaction
      Return Me.BeginTransaction()
    End Function

    ''' <summary>
    ''' Trace at depth 2: the first call lowers the depth to 1 and returns. The second lowers it to
    ''' 0, then commits, or rolls back if an inner level was rolled back, and disposes and clears
    ''' the SqlTransaction.
    ''' </summary>
    Friend Sub CommitTransaction()
      m_TransactionOpenCount = m_TransactionOpenCount - 1
      If m_TransactionOpenCount = 0 Then
        'OK, last call commits transaction (otherwise, do nothing)
        If m_TransactionCanceled Then
          m_TransactionADODotNet.Rollback()
        Else
          m_TransactionADODotNet.Commit()
        End If

        m_TransactionADODotNet.Dispose()
        m_TransactionADODotNet = Nothing

        ' Runs after both Commit and the canceled Rollback, so the cache never outlives a finished
        ' transaction.
        m_Cache.Clear()
      End If
    End Sub

    ''' <summary>
    ''' An inner rollback only lowers the count and sets m_TransactionCanceled. So an outer Commit
    ''' rolls back the whole transaction, the inner level's work with it.
    ''' </summary>
    Friend Sub RollbackTransaction()
      m_TransactionOpenCount = m_TransactionOpenCount - 1
      m_TransactionCanceled = True
      If m_TransactionOpenCount = 0 Then
        'OK, last call rolls back transaction (otherwise, do nothing)
        Try
          Try
            ' A SqlException numbered 3903 is ignored and any other is rethrown. Either way, the
            ' Finally still disposes and clears the transaction.
            m_TransactionADODotNet.Rollback()
          Catch ex As SqlException
            If ex.Number <> 3903 Then
              Throw
            End If
          End Try
        Finally
          m_TransactionADODotNet.Dispose()
          m_TransactionADODotNet = Nothing
        End Try

        ' Placed after the Try, so the cache is cleared only when the rollback succeeded or its
        ' exception was ignored.
        m_Cache.Clear()
      End If
    End Sub

    ''' <summary>
    ''' Nothing when no transaction is open. While one is open, ADO.NET requires commands on
    ''' ConnectionADODotNet to carry it, which is why the helpers below assign it.
    ''' </summary>
    Public ReadOnly Property TransactionADODotNet() As SqlClient.SqlTransaction
      Get
        Return Me.m_TransactionADODotNet
      End Get
    End Property

#Region "ADODB Recordsets (only one R/S per connection at a time)..."
    ''' <summary>
    ''' Forward-only, server-side, read-only SQL text on the connection without shape;
    ''' DisconnectedSet is passed through as given.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function ReturnRS_FwdRO(ByVal Sql As String, Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset
      Return m_CompanyConnectionInformation.Application.ReturnRS(Me.ConnectionADODB, _
                                                                 Sql, _
                                                                 ADODB.CursorTypeEnum.adOpenForwardOnly, _
                                                                 ADODB.CursorLocationEnum.adUseServer, _
                                                                 ADODB.LockTypeEnum.adLockReadOnly, _
                                                                 ADODB.CommandTypeEnum.adCmdText, _
                                                                 DisconnectedSet)
    End Function


#Region "ADODB.Recordsets NOT VELVATRA Recommended..."
    ''' <summary>
    ''' The defaults give a static, client-side, optimistic-lock SQL text query. Both public
    ''' ReturnRS overloads use the connection without shape.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function ReturnRS(ByVal Sql As String, _
                             Optional ByVal CursorType As ADODB.CursorTypeEnum = ADODB.CursorTypeEnum.adOpenStatic, _
                             Optional ByVal CursorLocation As ADODB.CursorLocationEnum = ADODB.CursorLocationEnum.adUseClient, _
                             Optional ByVal LockType As ADODB.LockTypeEnum = ADODB.LockTypeEnum.adLockOptimistic, _
                             Optional ByVal CommandType As ADODB.CommandTypeEnum = ADODB.CommandTypeEnum.adCmdText, _
                             Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset
      Return Me.m_CompanyConnectionInformation.Application.ReturnRS(Me.ConnectionADODB, Sql, CursorType, CursorLocation, LockType, CommandType, DisconnectedSet)
    End Function

    <CLSCompliant(False)> _
    Public Function ReturnRS(ByVal Cmd As ADODB.Command, _
                             ByVal CursorType As ADODB.CursorTypeEnum, _
                             ByVal CursorLocation As ADODB.CursorLocationEnum, _
                             ByVal LockType As ADODB.LockTypeEnum, _
                             ByVal CommandType As ADODB.CommandTypeEnum, _
                             Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset

      Return Me.m_CompanyConnectionInformation.Application.ReturnRS(Me.ConnectionADODB, Cmd, CursorType, CursorLocation, LockType, CommandType, DisconnectedSet)
    End Function
#End Region

    ''' <summary>
    ''' Reached only through IConnections, and unlike the public overloads it runs on the connection
    ''' with shape. A String is run as SQL text; anything else is cast to ADODB.Command, so other
    ''' types raise InvalidCastException.
    ''' </summary>
    <CLSCompliant(False)> _
    Private Function ReturnRS_ITransaction(ByVal Cmd As Object, _
                  ByVal CursorType As ADODB.CursorTypeEnum, _
                  ByVal CursorLocation As ADODB.CursorLocationEnum, _
                  ByVal LockType As ADODB.LockTypeEnum, _
                  ByVal CommandType As ADODB.CommandTypeEnum, _
                  Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset _
                  Implements ACCTivateAppInterfaces.IConnections.ReturnRS
      If TypeOf Cmd Is String Then
        Return m_CompanyConnectionInformation.Application.ReturnRS(Me.ConnectionADODBWithShape, _
                                                                   CStr(Cmd), _
                                                                   CursorType, _
                                                                   CursorLocation, _
                                                                   LockType, _
                                                                   CommandType, _
                                                                   DisconnectedSet)
      Else
        Return m_CompanyConnectionInformation.Application.ReturnRS(Me.ConnectionADODBWithShape, _
                                                                   CType(Cmd, ADODB.Command), _
                                                                   CursorType, _
                                                                   CursorLocation, _
                                                                   LockType, _
                                                                   CommandType, _
                                                                   DisconnectedSet)
      End If
    End Function

    ''' <summary>
    ''' Forwards unchanged to ReturnRS, so it reads through the connection without shape.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function ReturnCYMARS(ByVal Sql As String, _
                                 ByVal CursorType As ADODB.CursorTypeEnum, _
                                 ByVal CursorLocation As ADODB.CursorLocationEnum, _
                                 ByVal LockType As ADODB.LockTypeEnum, _
                                 ByVal CommandType As ADODB.CommandTypeEnum, _
                                 Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset

      Return Me.ReturnRS(Sql, CursorType, CursorLocation, LockType, CommandType, DisconnectedSet)
    End Function

    <CLSCompliant(False)> _
    Public Function ReturnCYMARS(ByVal Cmd As ADODB.Command, _
                           ByVal CursorType As ADODB.CursorTypeEnum, _
                           ByVal CursorLocation As ADODB.CursorLocationEnum, _
                           ByVal LockType As ADODB.LockTypeEnum, _
                           ByVal CommandType As ADODB.CommandTypeEnum, _
                           Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset

      Return Me.ReturnRS(Cmd, CursorType, CursorLocation, LockType, CommandType, DisconnectedSet)
    End Function


    ''' <summary>
    ''' Despite the name, the result is the same disconnected, static, read-only client-batch set
    ''' that ReturnDisconnectedReadonlyRS returns.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function ReturnForwardReadonlyRS(ByVal Sql As String) As ADODB.Recordset
      Return Me.ReturnDisconnectedReadonlyRS(Sql)
    End Function

    <CLSCompliant(False)> _
    Public Function ReturnForwardReadonlyRS(ByVal Cmd As ADODB.Command) As ADODB.Recordset
      Return Me.ReturnDisconnectedReadonlyRS(Cmd)
    End Function

    ''' <summary>
    ''' Fixed options: static cursor, client-batch location, read-only lock, SQL text, and
    ''' DisconnectedSet True handed to Application.ReturnRS.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function ReturnDisconnectedReadonlyRS(ByVal Sql As String) As ADODB.Recordset
      Return Me.ReturnRS(Sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClientBatch, _
          ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
    End Function

    <CLSCompliant(False)> _
    Public Function ReturnDisconnectedReadonlyRS(ByVal Cmd As ADODB.Command) As ADODB.Recordset
      ' adCmdText is passed for the Command overload as well.
      Return Me.ReturnRS(Cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClientBatch, _
          ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
    End Function
#End Region

#Region "ADO.Net Only (no data readers because of multiple active result set issue)..."
    ''' <summary>
    ''' The select command carries the connection and transaction current at this moment.
    ''' SqlCommandBuilder derives the update, insert and delete commands from the select's result
    ''' schema. The select must therefore return key or unique column information, or the Get calls
    ''' throw InvalidOperationException.
    ''' </summary>
    Public Function CreateDataAdapter(ByVal SelectCommand As String) As SqlDataAdapter
      Dim cmd As New SqlCommand(SelectCommand, Me.ConnectionADODotNet, Me.TransactionADODotNet)
      Dim da = New SqlDataAdapter(cmd)
      Dim cb = New SqlClient.SqlCommandBuilder(da)
      da.UpdateCommand = cb.GetUpdateCommand
      da.InsertCommand = cb.GetInsertCommand
      da.DeleteCommand = cb.GetDeleteCommand
      Return da
    End Function

    <CLSCompliant(False)> _
    Public Function RunSQLReturnScalar(ByVal SQL As String) As Object
      ' Runs through the ADODB connection without shape, unlike ReturnValue, which uses ADO.NET.
      Return Me.m_CompanyConnectionInformation.Application.RunSQLReturnScalar(Me.ConnectionADODB, SQL)
    End Function

#Region "ADO.Net..."
    Public Sub ExecuteADODotNetCommand(ByVal Sql As String)
      ' Sends the current transaction, Nothing when none is open, so the command runs inside any
      ' open transaction.
      Me.m_CompanyConnectionInformation.Application.ExecuteADODotNetCommand(Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Sql)
    End Sub

    Public Sub ExecuteADODotNetCommand(ByVal Cmd As SqlClient.SqlCommand)
      Me.m_CompanyConnectionInformation.Application.ExecuteADODotNetCommand(Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Cmd)
    End Sub
#End Region

#Region "ADODB..."
    Public Sub ExecuteADODBCommand(ByVal Sql As String)
      Me.m_CompanyConnectionInformation.Application.ExecuteADODBCommand(Me.ConnectionADODB, Sql)
    End Sub

    <CLSCompliant(False)> _
    Public Sub ExecuteADODBCommand(ByVal Cmd As ADODB.Command)
      Me.m_CompanyConnectionInformation.Application.ExecuteADODBCommand(Me.ConnectionADODB, Cmd)
    End Sub

    ''' <summary>
    ''' With Transaction True the batch runs under BeginTransaction. If a command throws, Commit is
    ''' skipped and disposing Trans rolls back; inside an outer transaction that only marks the
    ''' whole transaction canceled. Nothing entries are skipped, and entries that are not
    ''' ADODB.Command make DirectCast throw.
    ''' </summary>
    Public Sub ExecuteADODBCommands(ByVal Commands As ArrayList, Optional ByVal Transaction As Boolean = True)
      If Transaction Then
        Using Trans = Me.BeginTransaction

          For Each obj In Commands
            Dim Cmd As ADODB.Command = DirectCast(obj, ADODB.Command)

            If Not Cmd Is Nothing Then
              Me.ExecuteADODBCommand(Cmd)
            End If
          Next

          Trans.Commit()
        End Using
      Else

        ' Commands that ran before a failing one are not undone here.
        For Each obj In Commands
          Dim Cmd As ADODB.Command = DirectCast(obj, ADODB.Command)

          If Not Cmd Is Nothing Then
            Me.ExecuteADODBCommand(Cmd)
          End If
        Next

      End If
    End Sub
#End Region

    Public Sub ExecuteADODotNetCommands(ByVal Commands As List(Of SqlClient.SqlCommand), Optional ByVal Transaction As Boolean = True)
      ' The list is copied into an ArrayList, so both overloads share one loop.
      Me.ExecuteADODotNetCommands(New ArrayList(Commands), Transaction)
    End Sub

    ''' <summary>
    ''' Same flow as ExecuteADODBCommands, but for SqlCommand entries. Each one goes through
    ''' ExecuteADODotNetCommand and picks up the transaction begun here.
    ''' </summary>
    Public Sub ExecuteADODotNetCommands(ByVal Commands As ArrayList, Optional ByVal Transaction As Boolean = True)
      If Transaction Then 'Execute commands inside a transaction?
        Using Trans = Me.BeginTransaction

          For Each obj In Commands
            Dim Cmd As SqlCommand = DirectCast(obj, SqlCommand)

            If Not Cmd Is Nothing Then
              Me.ExecuteADODotNetCommand(Cmd)
            End If
          Next

          Trans.Commit()
        End Using
      Else

        For Each obj In Commands
          Dim Cmd As SqlCommand = DirectCast(obj, SqlCommand)

          If Not Cmd Is Nothing Then
            Me.ExecuteADODotNetCommand(Cmd)
          End If
        Next

      End If
    End Sub


#Region "ADO.Net..."
    Public Function ReturnValue(ByVal Cmd As SqlClient.SqlCommand, Optional ByVal FieldName As String = Nothing) As Object
      ' The caller's command is changed in place: any connection or transaction it held is
      ' replaced.
      Cmd.Connection = Me.ConnectionADODotNet
      Cmd.Transaction = Me.m_TransactionADODotNet

      Return Common.ReturnValue(Cmd, FieldName)
    End Function

    Public Function ReturnValue(ByVal Sql As String, Optional ByVal FieldName As String = Nothing) As Object
      Return Common.ReturnValue(Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Sql, FieldName)
    End Function
#End Region

    ''' <summary>
    ''' The reader keeps the shared SqlConnection busy until it is closed. Meanwhile other commands
    ''' on that connection fail unless it allows multiple active result sets, so callers must close
    ''' the reader.
    ''' </summary>
    Public Function ReturnDataReader(ByVal Cmd As SqlClient.SqlCommand) As SqlClient.SqlDataReader
      Cmd.Connection = Me.ConnectionADODotNet
      Cmd.Transaction = Me.m_TransactionADODotNet
      Return Cmd.ExecuteReader
    End Function

    ''' <summary>
    ''' Returns the first row of the table, loaded with AllSchema False, or Nothing when no rows
    ''' come back; further rows are ignored.
    ''' </summary>
    Public Function ReturnDataRow(ByVal Sql As String, ByVal TableName As String) As DataRow
      Dim dt As DataTable = Me.ReturnDatatable(Sql, TableName)
      If dt.Rows.Count > 0 Then
        Return dt.Rows(0)
      Else
        Return Nothing
      End If
    End Function

    Public Function ReturnDataRow(ByVal Cmd As SqlClient.SqlCommand, ByVal TableName As String) As DataRow
      Dim dt As DataTable = Me.ReturnDatatable(Cmd, TableName)
      If dt.Rows.Count > 0 Then
        Return dt.Rows(0)
      Else
        Return Nothing
      End If
    End Function

    Public Function ReturnDataTable(ByVal Cmd As SqlClient.SqlCommand, ByVal TableName As String, Optional ByVal AllSchema As Boolean = False) As DataTable
      Cmd.Connection = Me.ConnectionADODotNet
      Cmd.Transaction = Me.m_TransactionADODotNet
      Return Common.ReturnDataTable(Cmd, TableName, AllSchema)
    End Function

    Public Function ReturnDataTable(ByVal Sql As String, ByVal TableName As String, Optional ByVal AllSchema As Boolean = False) As DataTable
      ' The Sql overloads leave building the command to Common, giving it the current connection
      ' and transaction.
      Return Common.ReturnDataTable(Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Sql, TableName, AllSchema)
    End Function

    Public Function ReturnDataSet(ByVal Cmd As SqlClient.SqlCommand, ByVal TableName As String, Optional ByVal AllSchema As Boolean = False) As DataSet
      Cmd.Connection = Me.ConnectionADODotNet
      Cmd.Transaction = Me.m_TransactionADODotNet
      Return Common.ReturnDataSet(Cmd, TableName, AllSchema)
    End Function

    Public Function ReturnDataSet(ByVal Cmd As SqlClient.SqlCommand, ByVal TableNames() As String, Optional ByVal AllSchema As Boolean = False) As DataSet
      Cmd.Connection = Me.ConnectionADODotNet
      Cmd.Transaction = Me.m_TransactionADODotNet
      Return Common.ReturnDataSet(Cmd, TableNames, AllSchema)
    End Function

    Public Function ReturnDataSet(ByVal Sql As String, ByVal TableName As String, Optional ByVal AllSchema As Boolean = False) As DataSet
      Return Common.ReturnDataSet(Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Sql, TableName, AllSchema)
    End Function

    Public Function ReturnDataSet(ByVal Sql As String, ByVal TableNames() As String, Optional ByVal AllSchema As Boolean = False) As DataSet
      Return Common.ReturnDataSet(Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Sql, TableNames, AllSchema)
    End Function

    ''' <summary>
    ''' Skip and Count go to Common.ReturnDataSet unchanged; the paging is done there.
    ''' </summary>
    Public Function ReturnDataSet(ByVal Cmd As SqlClient.SqlCommand, ByVal TableName As String, ByVal Skip As Integer, ByVal Count As Integer, _
                                  Optional ByVal AllSchema As Boolean = False) As DataSet
      Cmd.Connection = Me.ConnectionADODotNet
      Cmd.Transaction = Me.m_TransactionADODotNet
      Return Common.ReturnDataSet(Cmd, TableName, Skip, Count, AllSchema)
    End Function

    Public Function ReturnDataSet(ByVal Sql As String, ByVal TableName As String, ByVal Skip As Integer, ByVal Count As Integer, _
                                  Optional ByVal AllSchema As Boolean = False) As DataSet
      Return Common.ReturnDataSet(Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Sql, TableName, Skip, Count, AllSchema)
    End Function

    ''' <summary>
    ''' Fills the caller's DataSet in place rather than creating a new one.
    ''' </summary>
    Public Sub FillDataSet(ByVal DataSet As DataSet, ByVal Cmd As SqlClient.SqlCommand, ByVal TableNames() As String, ByVal AllSchema As Boolean)
      Cmd.Connection = Me.ConnectionADODotNet
      Cmd.Transaction = Me.m_TransactionADODotNet
      Common.FillDataSet(DataSet, Cmd, TableNames, AllSchema)
    End Sub

    Public Sub FillDataSet(ByVal DataSet As DataSet, ByVal Cmd As SqlClient.SqlCommand, ByVal TableName As String, ByVal AllSchema As Boolean)
      Cmd.Connection = Me.ConnectionADODotNet
      Cmd.Transaction = Me.m_TransactionADODotNet
      Common.FillDataSet(DataSet, Cmd, TableName, AllSchema)
    End Sub

    Public Sub FillDataSet(ByVal DataSet As DataSet, ByVal Sql As String, ByVal TableNames() As String, ByVal AllSchema As Boolean)
      Common.FillDataSet(DataSet, Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Sql, TableNames, AllSchema)
    End Sub

    Public Sub FillDataSet(ByVal DataSet As DataSet, ByVal Sql As String, ByVal TableName As String, ByVal AllSchema As Boolean)
      Common.FillDataSet(DataSet, Me.ConnectionADODotNet, Me.m_TransactionADODotNet, Sql, TableName, AllSchema)
    End Sub
#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Dispose reaches Close at most once; Close also has its own m_Closed guard.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          Me.Close()
        End If
      End If
      Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

  End Class
End Namespace
