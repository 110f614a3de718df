' Base class for work that runs on one background thread and reports through a log, a progress
' tracker, a question list and a result queue. Start stores the subroutine and launches
' ThreadProcess on a new thread unless one is alive. In Debug mode it runs the subroutine on the
' caller's thread instead. ThreadProcess calls the subroutine with this reporter, turns the
' application's exceptions into log notes, and marks the run completed only when nothing new needs
' attention. Retry starts the stored subroutine again if the last run neither completed nor is
' still running.
Imports System.Threading
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate
Public Class BackgroundProcessReporter
    Implements ACCTivateAppInterfaces.IBackgroundProcessReporter

    Protected m_User As User
    Protected m_SignalControl As SignalControl
    Protected Friend m_Log As Log
    Protected m_Cancel As Boolean
    Protected m_Thread As Thread
    Protected m_Process As BackgroundSubroutine
    ''' <summary>
    ''' Questions are not cleared between runs. ThreadProcess compares counts to find the questions
    ''' that were added.
    ''' </summary>
    Protected Friend m_Questions As New Questions
    Protected m_Debug As Boolean = False
    Protected Friend m_RollbackOnWarnings As Boolean

    Protected Friend WithEvents m_ProgressTracker As ProgressTracker
    Protected m_Completed As Boolean
    ''' <summary>
    ''' The worker thread writes results and the caller reads them, so the queue must be concurrent.
    ''' </summary>
    Protected Friend m_Results As New Concurrent.ConcurrentQueue(Of Object)

    Public Sub New(User As User, Optional SignalControl As SignalControl = Nothing)
        m_SignalControl = SignalControl
        m_User = User
        m_Log = New Log
        m_Log.SignalControl = m_SignalControl
        m_ProgressTracker = New ProgressTracker
    End Sub

    Public ReadOnly Property User As User
        Get
            Return m_User
        End Get
    End Property

    Public Property Debug As Boolean
        Get
            Return m_Debug
        End Get
        Set(value As Boolean)
            m_Debug = value
        End Set
    End Property

    Public ReadOnly Property Completed As Boolean Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.Completed
        Get
            Return m_Completed
        End Get
    End Property

    Public ReadOnly Property Results As Concurrent.ConcurrentQueue(Of Object)
        Get
            Return m_Results
        End Get
    End Property

    Public Function GetResult() As Object
        Dim Result As Object = Nothing
        ' Returns results in the order they were added, and Nothing when the queue is empty.
        m_Results.TryDequeue(Result)
        Return Result
    End Function

    Private Sub IBackgroundProcessReporter_GetResult(ByRef Result As Object) Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.GetResult
        Result = GetResult()
    End Sub

    Public Sub AddResult(Result As Object)
        m_Results.Enqueue(Result)
    End Sub

    Private Sub ThreadProcess()
        Try
            ' These baselines let the check below count only the entries this run added. Example:
            ' with 2 warnings before and 3 after, the run completes only when m_RollbackOnWarnings
            ' is False.
            Dim LastErrors As Integer = Log.Errors.Count
            Dim LastWarnings As Integer = Log.Warnings.Count
            Dim LastQuestions As Integer = Questions.Count

            m_Process(Me)

            ' Completed only if nothing new was reported that requires attention.
            If Log.Errors.Count <= LastErrors _
                        AndAlso (Log.Warnings.Count <= LastWarnings Or Not m_RollbackOnWarnings) _
                        AndAlso Not (Questions.Count() > LastQuestions) Then
                m_Completed = True
            End If
        Catch ex As ACCTivateCancelException
            ' Any exception leaves m_Completed False, so Retry can start the work again. The
            ' specific exception types are tested before ACCTivateException and Exception.
            m_Log.LogNote(ex.Message, Log.EntryType.ErrorNote)
        Catch ex As ACCTivateWarningException
            m_Log.LogNote(ex.Message, Log.EntryType.WarningNote)
        Catch ex As ACCTivateException
            m_Log.LogNote(ex.Message, Log.EntryType.ErrorNote)
        Catch ex As Exception
            m_Log.LogCrash("Background process returned an exception", ex)
        End Try
    End Sub

    Protected Overridable Sub Start(Process As BackgroundSubroutine)
        ' Debug mode skips the running check and creates no thread, so Running stays False and the
        ' caller blocks until the work ends.
        If m_Debug Then
            m_Cancel = False
            m_Process = Process
            m_Log.Clear()

            ThreadProcess()
        Else
            SyncLock Me
                ' A call made while the thread is alive is ignored, and m_Process is not replaced.
                ' Each new start clears the cancel flag and the log.
                If Not Me.Running Then
                    m_Cancel = False
                    m_Process = Process
                    m_Log.Clear()

                    m_Thread = New Thread(AddressOf ThreadProcess)
                    m_Thread.Start()
                End If
            End SyncLock
        End If
    End Sub

    Public Overridable Sub Cancel()
        ' Only sets the flag. The running subroutine must read Canceled to stop.
        m_Cancel = True
    End Sub

    Public ReadOnly Property ProgressReporter As ACCTivateAppInterfaces.IProgressReporter Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.ProgressReporter
        Get
            Return m_ProgressTracker
        End Get
    End Property

    Public ReadOnly Property ProgressTracker As ProgressTracker
        Get
            Return m_ProgressTracker
        End Get
    End Property

    Public Overridable ReadOnly Property Log As Log
        Get
            Return m_Log
        End Get
    End Property

    Private ReadOnly Property Log1 As ACCTivateAppInterfaces.IDataExchangeLog Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.Log
        Get
            Return m_Log
        End Get
    End Property

    Public Overridable ReadOnly Property Canceled As Boolean Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.Canceled
        Get
            Return m_Cancel
        End Get
    End Property

    Public Overridable ReadOnly Property Running As Boolean Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.Running
        Get
            If m_Thread Is Nothing Then
                Return False
            Else
                Return m_Thread.IsAlive
            End If
        End Get
    End Property

    Public Overridable ReadOnly Property ProgressMessage As String Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.ProgressMessage
        Get
            Return m_ProgressTracker.Message
        End Get
    End Property

    Public Overridable ReadOnly Property ProgressPercent As Integer Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.ProgressPercent
        Get
            Return m_ProgressTracker.Percent
        End Get
    End Property

    Public Overridable ReadOnly Property LogRowCount As Integer Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.LogRowCount
        Get
            Return m_Log.Count
        End Get
    End Property

    Public Overridable Sub GetLogRow(RowIndex As Integer, ByRef Time As Date, ByRef Line As String, ByRef Note As String, ByRef Type As Integer, ByRef Ex As Exception) Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.GetLogRow
        m_Log.GetRow(RowIndex, Time, Line, Note, Type, Ex)
    End Sub

    Public Overridable Function GetLogRowValue(RowIndex As Integer, ColumnName As String) As Object Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.GetLogRowValue
        Return m_Log.GetRowValue(RowIndex, ColumnName)
    End Function

    Public Overridable ReadOnly Property Questions As Questions
        Get
            Return m_Questions
        End Get
    End Property

    Private ReadOnly Property Questions1 As ACCTivateAppInterfaces.IQuestions Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.Questions
        Get
            Return Questions
        End Get
    End Property

    Public Overridable Sub Retry() Implements ACCTivateAppInterfaces.IBackgroundProcessReporter.Retry
        ' After a run that completed, Retry does nothing, because m_Completed is never reset.
        If Not Completed AndAlso Not Running Then
            Start(m_Process)
        End If
    End Sub

    ''' <summary>
    ''' Specifies whether the process should rollback if an error, warning, or question occurs
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property RollbackOnWarnings As Boolean
        Get
            Return m_RollbackOnWarnings
        End Get
    End Property

End Class
End Namespace
