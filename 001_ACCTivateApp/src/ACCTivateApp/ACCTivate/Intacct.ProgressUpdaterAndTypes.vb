' Keeps each table's synchronization to one runner at a time, using a row in tbSyncTime as a lease
' that holds a holder token and a heartbeat time. Start waits for the lease, reads the cutoff date
' for the sync and then starts a background thread running UpdaterProc. That thread refreshes the
' heartbeat until an exception or a thread abort from Dispose stops it, and then clears the lease.
' The rest of the file declares the structures, enums and delegates that describe event-log
' records for per-entry sync.
Imports ACCTivate.XtremeReports
Imports System.Text
Imports MarketplaceWebServiceOrders
Imports MarketplaceWebServiceOrders.Model
Imports XtremeSuiteControls
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

    Partial Public Class Intacct
        Implements IIntacct
        Partial Private Class IntacctSyncProgressUpdater
            Implements IDisposable
            ''' <summary>
            ''' Carries what the heartbeat thread needs; Token marks this holder, so heartbeat and
            ''' release statements only touch a row this run still owns.
            ''' </summary>
            Private Structure UpdaterInfo
                Public User As User
                Public TableName As String
                Public Token As Guid
            End Structure
            Public Function Start(Timeout As Integer) As Boolean
                Dim u = m_ui.User
                Dim Token = Guid.NewGuid
                Using cn = m_ui.User.OpenDBConnectionADODotNet
                    ' HOLDLOCK and UPDLOCK keep the row, or the key range when no row exists,
                    ' locked until the transaction commits. Two callers therefore cannot both see no
                    ' row and both insert, or both take the same marker. The UPDATE changes
                    ' nothing while another token is set and fresh, so a zero row count means
                    ' another sync holds the table.
                    Using cm As New SqlClient.SqlCommand("BEGIN TRAN " &
                                                         "IF EXISTS(SELECT * FROM tbSyncTime WITH (HOLDLOCK, UPDLOCK, ROWLOCK) WHERE TableName=@TableName) " &
                                                         "UPDATE tbSyncTime SET @StalePeriod=DATEDIFF(s,InProgressDate,GETUTCDATE()),InProgressUser=@GUIDAccess,InProgressDate=GETUTCDATE(),InProgressToken=@Token WHERE TableName=@TableName AND (InProgressToken IS NULL OR DATEDIFF(s,InProgressDate,GETUTCDATE())>@Expiration) " &
                                                         "ELSE " &
                                                         "INSERT INTO tbSyncTime (TableName,SyncTime,InProgressUser,InProgressDate,InProgressToken) VALUES(@TableName,'1900-01-01',@GUIDAccess,GETUTCDATE(),@Token) " &
                                                         "COMMIT TRAN", cn)
                        With cm.Parameters
                            With .Add("@StalePeriod", SqlDbType.Int)
                                .Direction = ParameterDirection.Output
                            End With
                            .Add("@TableName", SqlDbType.VarChar, 50).Value = m_ui.TableName
                            .Add("@GUIDAccess", SqlDbType.UniqueIdentifier).Value = u.GUIDAccess
                            .Add("@Token", SqlDbType.UniqueIdentifier).Value = Token
                            ' A lease whose InProgressDate has not been refreshed for more than 20
                            ' seconds counts as abandoned and may be taken over by this caller.
                            .Add("@Expiration", SqlDbType.Int).Value = 20
                        End With
                        Dim sw = Stopwatch.StartNew()
                        Dim tLastLog = -1L
                        Dim n As Integer
                        ' Tries again every 5 seconds until the timeout passes, or forever when
                        ' Timeout is negative; the sleep runs before the check, so with Timeout 12
                        ' the attempts happen at about 0, 5 and 10 seconds and Start gives up near
                        ' 15 seconds.
                        Do
                            n = cm.ExecuteNonQuery()
                            If n > 0 Then
                                Exit Do
                            End If
                            ' The first failed attempt always logs; after that, waiting is logged
                            ' at most once every 30 seconds so a long wait does not flood the log.
                            If tLastLog < 0 OrElse sw.ElapsedMilliseconds - tLastLog >= 30 * 1000 Then
                                ErrorLog.MsgLog(u.LogHeader, String.Format("Previous synchronization for {0} is still in progress. Have been waiting for {1:d} seconds for previous sync to complete.", m_ui.TableName, CInt(Math.Floor(sw.Elapsed.TotalSeconds))), Nothing, "")
                                tLastLog = sw.ElapsedMilliseconds
                            End If
                            Threading.Thread.Sleep(5000)
                        Loop While Timeout < 0 OrElse sw.ElapsedMilliseconds < Timeout * 1000
                        sw.Stop()
                        ' A zero row count means the last attempt still found a fresh lease held
                        ' by another token.
                        If n = 0 Then
                            Return False
                        ElseIf Not IsDBNull(cm.Parameters("@StalePeriod").Value) Then
                            ErrorLog.MsgLog(u, String.Format("Previous synchronization for {0} has been inactive for {1} seconds. Expecting activity at least every {2} seconds, so assuming that sync failed.", m_ui.TableName, cm.Parameters("@StalePeriod").Value, UpdateFrequency), Nothing, "")
                        End If
                    End Using
                    ' The cutoff is read only after the lease is held, so no other sync can move
                    ' SyncTime during this read.
                    m_CutoffDate = GetSyncTime(cn, m_ui.TableName)

                    ' UpdaterInfo is a structure, so this assignment makes a copy; the token goes
                    ' to the thread without changing m_ui.
                    Dim uiCopy = m_ui
                    uiCopy.Token = Token
                    m_Thread.Start(uiCopy)
                    m_bStarted = True
                End Using
                Return True
            End Function
            Private Function GetSyncTime(cn As SqlClient.SqlConnection, Table As String) As DateTime
                Using cm As New SqlClient.SqlCommand("SELECT SyncTime,FullSync FROM tbSyncTime WHERE TableName=@TableName", cn)
                    cm.Parameters.Add("@TableName", SqlDbType.VarChar, 50).Value = Table
                    Using rd = cm.ExecuteReader
                        ' With no row, or with FullSync set, the earliest SQL Server date is
                        ' returned so that every record falls after the cutoff.
                        If Not rd.Read Then Return SqlTypes.SqlDateTime.MinValue.Value
                        If rd.GetBoolean(1) Then Return SqlTypes.SqlDateTime.MinValue.Value
                        ' Going back one day gives overlap with the last run; a SyncTime at noon
                        ' yields noon of the previous day.
                        Return rd.GetDateTime(0).AddDays(-1)
                    End Using
                End Using
            End Function
            Private Shared Sub UpdaterProc(data As Object)
                Dim ui = DirectCast(data, UpdaterInfo)
                Dim u = ui.User
                Using cn = u.OpenDBConnectionADODotNet
                    ' Both statements match on the token, so once another caller has taken over an
                    ' expired lease, this thread neither refreshes nor clears that caller's row.
                    Using cm As New SqlClient.SqlCommand("UPDATE tbSyncTime SET InProgressDate=GETUTCDATE() WHERE TableName=@TableName AND InProgressToken=@Token", cn)
                        Using cmDone As New SqlClient.SqlCommand("UPDATE tbSyncTime SET InProgressUser=NULL,InProgressDate=NULL,InProgressToken=NULL WHERE TableName=@TableName AND InProgressToken=@Token", cn)
                            cm.Parameters.AddWithValue("@TableName", ui.TableName)
                            cmDone.Parameters.AddWithValue("@TableName", ui.TableName)
                            cm.Parameters.Add("@Token", SqlDbType.UniqueIdentifier).Value = ui.Token
                            cmDone.Parameters.Add("@Token", SqlDbType.UniqueIdentifier).Value = ui.Token

                            ' The loop never ends on its own; only an exception, including the
                            ' ThreadAbortException raised by Dispose, leaves it.
                            Try
                                Do
                                    cm.ExecuteNonQuery()
                                    Threading.Thread.Sleep(UpdateFrequency * 1000)
                                Loop
                            Catch ex As Exception
                                ' A failed release is ignored, because the lease then simply
                                ' expires after its 20-second window.
                                Try
                                    cmDone.ExecuteNonQuery()
                                Catch
                                End Try
                            End Try
                        End Using
                    End Using
                End Using
            End Sub

            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        ' Aborting the thread sends it into UpdaterProc's catch block, which
                        ' releases the lease before the thread ends.
                        If Not m_Thread Is Nothing AndAlso m_Thread.IsAlive Then
                            m_Thread.Abort()
                        End If
                    End If
                End If
                ' Set on every call, so any later Dispose does nothing.
                Me.disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Me.Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
        End Class
        ''' <summary>
        ''' Each member is a separate bit, so operations combine; insert plus update gives 6.
        ''' </summary>
        <Flags()>
        Private Enum EventLogOperationFlags
            elofDelete = 1
            elofInsert = 2
            elofUpdate = 4
        End Enum
        ''' <summary>
        ''' Describes one event-log entry passed to a SyncOneEventLogEntry handler, pairing the
        ''' local Guid key with the Intacct string key and recording which side owns the record and
        ''' which side logged the change.
        ''' </summary>
        Private Structure SyncFunctionInfo
            Public RecordNo As Integer
            Public Operation As EventLogOperation
            Public ACCTKey As Guid?
            Public IntacctKey As String
            Public OwnedByACCT As Boolean
            Public LogSourceIsACCT As Boolean
            Public Timestamp As Date
        End Structure
        Private Structure ACCTivateDimensions
            Public Branch As String
            Public CustomerType As String
            Public Employee As String
            Public ProductClass As String
            Public ProductType As String
            Public SalesCategory As String
            Public User As String
            Public VendorType As String
            Public Warehouse As String
        End Structure

        ''' <summary>
        ''' Event Log record operations. These are encoded as their ASCII code.
        ''' </summary>
        Public Enum EventLogOperation
            ''' <summary>
            ''' eloNone marks the absence of an operation and has no letter code.
            ''' </summary>
            eloNone = 0
            eloDelete = 68
            eloInsert = 73
            eloUpdate = 85
        End Enum

        Private Delegate Sub SyncOneEventLogEntry(ByVal Info As SyncFunctionInfo)
        Public Delegate Sub SyncDelegate()
    End Class
End Namespace
