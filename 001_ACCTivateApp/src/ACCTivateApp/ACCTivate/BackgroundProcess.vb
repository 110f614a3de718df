' Defines the pieces of the background-work model: a delegate for work run by a reporter, question
' rows kept in a locked DataTable, a progress tracker that folds one nested tracker into its own
' percent, and tasks that run one at a time. BackgroundProcess keeps a linked-list queue guarded
' by a private monitor object. QueueTask adds a task, calls the inherited Start, which launches a
' worker thread only if none is alive, and pulses the monitor. The worker loop dequeues under the
' lock, advances the progress tracker, runs the task outside the lock, and waits when the queue is
' empty until QueueTask or RequestStop pulses it.
Imports System.Threading

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' The signature of work passed to Start. It receives the reporter that runs it, so it can log,
''' report progress, and read the cancel flag.
''' </summary>
Public Delegate Sub BackgroundSubroutine(Process As BackgroundProcessReporter)

''' <summary>
''' A snapshot of one question row built by PopulateQuestion. Changing its fields does not change
''' the Questions table.
''' </summary>
Public Class Question
    Implements ACCTivateAppInterfaces.IQuestion

    Public ID As String
    Public Description As String
    Public Type As String
    Public DefaultValue As String
    Public Value As String
    Public Tag As Object

    Public ReadOnly Property ValueBool As Boolean
        Get
            ' Converts Value through CBoolean, passing False as the fallback.
            Return CBoolean(Value, False)
        End Get
    End Property

    Private ReadOnly Property ID1 As String Implements ACCTivateAppInterfaces.IQuestion.ID
        Get
            Return ID
        End Get
    End Property

    Private ReadOnly Property Description1 As String Implements ACCTivateAppInterfaces.IQuestion.Description
        Get
            Return Description
        End Get
    End Property

    Private ReadOnly Property Type1 As String Implements ACCTivateAppInterfaces.IQuestion.Type
        Get
            Return Type
        End Get
    End Property

    Private ReadOnly Property DefaultValue1 As String Implements ACCTivateAppInterfaces.IQuestion.DefaultValue
        Get
            Return DefaultValue
        End Get
    End Property

    Private ReadOnly Property Value1 As String Implements ACCTivateAppInterfaces.IQuestion.Value
        Get
            Return Value
        End Get
    End Property

    Private ReadOnly Property Tag1 As String Implements ACCTivateAppInterfaces.IQuestion.Tag
        Get
            Return Tag
        End Get
    End Property
End Class

''' <summary>
''' Stores question rows in a DataTable. Every public member locks the table. Index-based members
''' use the table's insertion order, while ID lookups go through a view sorted on ID.
''' </summary>
Public Class Questions
    Implements ACCTivateAppInterfaces.IQuestions

    Private Table As DataTable
    Private QuestionByID As DataView

    Public Sub New()
        Table = New DataTable
        Table.Columns.Add("ID", GetType(String))
        Table.Columns.Add("Description", GetType(String))
        Table.Columns.Add("Type", GetType(String))
        Table.Columns.Add("DefaultValue", GetType(String))
        Table.Columns.Add("Value", GetType(String))
        Table.Columns.Add("Tag", GetType(Object))

        ' The view is sorted on ID so FindRows can look rows up by ID. It tracks rows added later.
        QuestionByID = New DataView(Table, "", "ID", DataViewRowState.CurrentRows)
    End Sub

    Public Function Count() As Integer
        SyncLock Table
            Return Table.Rows.Count
        End SyncLock
    End Function

    ''' <summary>
    ''' Does not check for an existing ID, so duplicate IDs can exist. Every new row starts with an
    ''' empty Value.
    ''' </summary>
    Protected Sub Add(ID As String, Description As String, Type As String, DefaultValue As String, Tag As Object)
        SyncLock Table
            Dim Row As DataRow = Table.NewRow
            Row!ID = ID
            Row!Description = Description
            Row!Type = Type
            Row!DefaultValue = DefaultValue
            Row!Value = ""
            Row!Tag = Tag
            Table.Rows.Add(Row)
        End SyncLock
    End Sub

    ' Adds ability to set or add (mainly to pass in tag during background process).
    Public Sub SetQuestion(ID As String, Description As String, Type As String, DefaultValue As String, Tag As Object)
        SyncLock Table
            ' An existing row keeps its position, but all of its fields are replaced and its
            ' answer is cleared.
            Dim Row = FindRowByID(ID)

            If Row IsNot Nothing Then
                Row!ID = ID
                Row!Description = Description
                Row!Type = Type
                Row!DefaultValue = DefaultValue
                Row!Value = ""
                Row!Tag = Tag
            Else
                Add(ID, Description, Type, DefaultValue, Tag)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Does not lock by itself, so callers must hold the Table lock. With duplicate IDs it returns
    ''' the first match in sort order.
    ''' </summary>
    Private Function FindRowByID(ID As String) As DataRow
        Dim RowViews As DataRowView() = QuestionByID.FindRows(ID)

        If RowViews Is Nothing OrElse UBound(RowViews) < 0 Then
            Return Nothing
        Else
            Return RowViews(0).Row
        End If
    End Function

    Public Sub SetValue(Index As Integer, Value As String)
        SyncLock Table
            ' An index at or past the row count is ignored without an error.
            If Index < Table.Rows.Count Then Table.Rows(Index)!Value = Value
        End SyncLock
    End Sub

    Public Function GetValue(Index As Integer) As String Implements ACCTivateAppInterfaces.IQuestions.ValueByIndex
        SyncLock Table
            ' Returns "" instead of throwing for an index past the last row.
            If Index < Table.Rows.Count Then
                Return Table.Rows(Index)!Value
            Else
                Return ""
            End If
        End SyncLock
    End Function

    Protected Function PopulateQuestion(Row As DataRow) As Question
        If Row Is Nothing Then
            Return Nothing
        Else
            Dim Question As New Question
            ' Appending "" turns a null field into an empty string.
            Question.ID = Row!ID & ""
            Question.Description = Row!Description & ""
            Question.Type = Row!Type & ""
            Question.DefaultValue = Row!DefaultValue & ""
            Question.Value = Row!Value & ""
            Question.Tag = Row!Tag

            Return Question
        End If
    End Function

    Public Function GetQuestion(Index As Integer) As Question
        SyncLock Table
            ' Unlike GetValue, an out-of-range index throws here.
            Return PopulateQuestion(Table.Rows(Index))
        End SyncLock
    End Function

    Public Function GetQuestionByID(ID As String) As Question
        SyncLock Table
            Return PopulateQuestion(FindRowByID(ID))
        End SyncLock
    End Function

    Private Function IQuestions_GetQuestion(Index As Integer) As ACCTivateAppInterfaces.IQuestion Implements ACCTivateAppInterfaces.IQuestions.GetQuestion
        Return GetQuestion(Index)
    End Function
End Class

''' <summary>
''' Keeps its state in an immutable ProgressTrackerState, which every change replaces as a whole. A
''' reader that copies m_State once therefore sees a consistent message, position, total and
''' subprogress. A negative position or total means the progress is indeterminate.
''' </summary>
Public Class ProgressTracker
    Implements ACCTivateAppInterfaces.IProgressTracker

    Private Class ProgressTrackerState
        Private m_Message As String
        Private m_Position As Integer
        Private m_Total As Integer
        Private WithEvents m_Subprogress As ProgressTracker

        Public Sub New(Message As String, Position As Integer, Total As Integer, Subprogress As ProgressTracker)
            m_Message = Message
            m_Position = Position
            m_Total = Total
            m_Subprogress = Subprogress
        End Sub

        Public ReadOnly Property Message As String
            Get
                Return m_Message
            End Get
        End Property

        Public ReadOnly Property Position As Integer
            Get
                Return m_Position
            End Get
        End Property

        Public ReadOnly Property Total As Integer
            Get
                Return m_Total
            End Get
        End Property

        Public ReadOnly Property Subprogress As ProgressTracker
            Get
                Return m_Subprogress
            End Get
        End Property

        Public ReadOnly Property IsIndeterminate As Boolean
            Get
                Return m_Position < 0 OrElse m_Total < 0
            End Get
        End Property
    End Class

    ''' <summary>
    ''' By default the tracker is indeterminate (position -1) with a total of 100.
    ''' </summary>
    Private m_State As New ProgressTrackerState("", -1, 100, Nothing)

    Public Sub New()
    End Sub

    Public Sub New(Message As String, Position As Integer, Total As Integer, Optional Subprogress As ProgressTracker = Nothing)
        SetProgress(Message, Position, Total, Subprogress)
    End Sub

    Public Sub SetProgress(Message As String, Position As Integer, Total As Integer, Optional Subprogress As ProgressTracker = Nothing)
        SyncLock Me
            m_State = New ProgressTrackerState(Message, Position, Total, Subprogress)
        End SyncLock
    End Sub

    Public Sub IncrementProgress(Optional Subprogress As ProgressTracker = Nothing) Implements ACCTivateAppInterfaces.IProgressTracker.IncrementProgress
        Dim State As ProgressTrackerState = m_State
        ' Stops at Total and ignores indeterminate state. Position 4 of 5 becomes 5, and 5 of 5
        ' stays 5.
        If State.Position < State.Total AndAlso Not State.IsIndeterminate Then
            m_State = New ProgressTrackerState(State.Message, State.Position + 1, State.Total, State.Subprogress)
        End If
    End Sub

    Public Property Subprogress As ProgressTracker Implements ACCTivateAppInterfaces.IProgressTracker.Subprogress
        Get
            Return m_State.Subprogress
        End Get
        Set(value As ProgressTracker)
            ' Keeps the message, position and total, and replaces only the nested tracker.
            Dim State As ProgressTrackerState = m_State
            m_State = New ProgressTrackerState(State.Message, State.Position, State.Total, value)
        End Set
    End Property

    Public ReadOnly Property Message As String Implements ACCTivateAppInterfaces.IProgressTracker.Message
        Get
            Dim Result As String = ""
            Dim Dummy As Integer = 0
            GetProgress(Result, Dummy)
            Return Result
        End Get
    End Property

    Public ReadOnly Property Percent As Integer Implements ACCTivateAppInterfaces.IProgressTracker.Percent
        Get
            Dim Result As Integer
            Dim Dummy As String = ""
            GetProgress(Dummy, Result)
            Return Result
        End Get
    End Property

    Public ReadOnly Property Position As Integer Implements ACCTivateAppInterfaces.IProgressTracker.Position
        Get
            Return m_State.Position
        End Get
    End Property

    Public ReadOnly Property Total As Integer Implements ACCTivateAppInterfaces.IProgressTracker.Total
        Get
            Return m_State.Total
        End Get
    End Property

    ''' <summary>
    ''' The nested tracker counts as one step, with its percent added before dividing by Total.
    ''' Example: position 2 of 4 with a subprogress at 50 gives (200 + 50) \ 4 = 62. A negative own
    ''' or nested value gives -1, and Total 0 gives 100. The messages are joined with ": " only when
    ''' both are non-empty, as in "Posting: Item 3". The call recurses through every nested level.
    ''' </summary>
    Public Sub GetProgress(ByRef Message As String, ByRef Percent As Integer)
        Dim LastSubmessage As String = ""
        Dim LastSubpercent As Integer = 0
        Dim State As ProgressTrackerState = m_State

        If State.Subprogress IsNot Nothing Then
            State.Subprogress.GetProgress(LastSubmessage, LastSubpercent)
        End If

        If State.IsIndeterminate Or LastSubpercent < 0 Then
            Percent = -1
        ElseIf State.Total = 0 Then
            Percent = 100
        Else
            Percent = Math.Min((State.Position * 100 + LastSubpercent) \ State.Total, 100)
        End If
        Message = State.Message & If(State.Message = "" OrElse LastSubmessage = "", "", ": ") & LastSubmessage
    End Sub
End Class

''' <summary>
''' The worker loop calls SetRunning before Run and SetCompleted after it, even when Run throws.
''' Cancel only sets the flag and wakes threads waiting on this object. The queue loop still runs a
''' cancelled task, so a Run override must check Cancelled itself.
''' </summary>
Public MustInherit Class BackgroundTask
    Implements ACCTivateAppInterfaces.IBackgroundTask

    Private m_Running As Boolean
    Private m_Completed As Boolean
    Private m_Cancelled As Boolean

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' The base Run does nothing. Overrides here call it last.
    ''' </summary>
    Public Overridable Sub Run(Process As BackgroundProcess)
    End Sub

    Public ReadOnly Property Running As Boolean Implements ACCTivateAppInterfaces.IBackgroundTask.Running
        Get
            Return m_Running
        End Get
    End Property

    Public ReadOnly Property Completed As Boolean Implements ACCTivateAppInterfaces.IBackgroundTask.Completed
        Get
            Return m_Completed
        End Get
    End Property

    Public ReadOnly Property Cancelled As Boolean Implements ACCTivateAppInterfaces.IBackgroundTask.Cancelled
        Get
            Return m_Cancelled
        End Get
    End Property

    Public Overridable Sub Cancel() Implements ACCTivateAppInterfaces.IBackgroundTask.Cancel
        SyncLock Me
            m_Cancelled = True
            Monitor.Pulse(Me)
        End SyncLock
    End Sub

    Friend Sub SetRunning()
        m_Running = True
    End Sub

    Friend Sub SetCompleted()
        m_Running = False
        m_Completed = True
    End Sub

End Class

Public Class BackgroundTaskAction
    Inherits BackgroundTask

    Private m_Task As Action(Of BackgroundTask, BackgroundProcess)

    ''' <summary>
    ''' The delegate receives this task as well, so it can read Cancelled.
    ''' </summary>
    Public Sub New(Task As Action(Of BackgroundTask, BackgroundProcess))
        m_Task = Task
    End Sub

    Public Overrides Sub Run(Process As BackgroundProcess)
        m_Task(Me, Process)
        MyBase.Run(Process)
    End Sub
End Class

''' <summary>
''' Maintains a queue of Background Tasks to execute.
''' </summary>
Public Class BackgroundProcess
    Inherits BackgroundProcessReporter

    ''' <summary>
    ''' Guarded by m_Monitor. Dequeue and Busy take the same lock.
    ''' </summary>
    Protected m_Queue As New LinkedList(Of BackgroundTask)
    Protected m_Monitor As Object = New MonObject
    Protected m_StopRequested As Boolean
    ''' <summary>
    ''' Set under the lock at the moment a task is taken, so Busy does not report idle between
    ''' dequeuing and running.
    ''' </summary>
    Protected m_Working As Boolean

    Private Class MonObject
    End Class

    Public Sub New(User As User, Optional SignalControl As SignalControl = Nothing)
        MyBase.New(User, SignalControl)
    End Sub

    ''' <summary>
    ''' Fails once a stop has been requested. Expedite puts the task at the front of the queue.
    ''' Start does nothing while the worker thread is alive, and the pulse wakes that thread if it
    ''' is waiting.
    ''' </summary>
    Public Function QueueTask(Task As BackgroundTask, Optional Expedite As Boolean = False) As BackgroundTask
        SyncLock m_Monitor
            If m_StopRequested Then Throw New Exception("Cannot add tasks to queue because stop was requested.")
            Dim Result As BackgroundTask = InternalQueueTask(Task, Expedite)
            Start(AddressOf BackgroundThread)
            Monitor.Pulse(m_Monitor)
            Return Result
        End SyncLock
    End Function

    ''' <summary>
    ''' Its return value becomes QueueTask's result.
    ''' </summary>
    Protected Overridable Function InternalQueueTask(Task As BackgroundTask, Optional Expedite As Boolean = False) As BackgroundTask
        If Expedite Then
            m_Queue.AddFirst(Task)
        Else
            m_Queue.AddLast(Task)
        End If
        Return Task
    End Function

    Protected Function Dequeue() As BackgroundTask
        ' Can be called while the lock is already held, because SyncLock is re-entrant for the
        ' same thread.
        SyncLock m_Monitor
            If m_Queue.Count > 0 Then
                Dim Node As LinkedListNode(Of BackgroundTask) = m_Queue.First
                m_Queue.RemoveFirst()
                Return Node.Value
            End If
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Tasks already queued still run. The loop exits only once the queue is empty and this flag is
    ''' set.
    ''' </summary>
    Public Overridable Sub RequestStop()
        SyncLock m_Monitor
            m_StopRequested = True
            Monitor.Pulse(m_Monitor)
        End SyncLock
    End Sub

    Public ReadOnly Property StopRequested As Boolean
        Get
            Return m_StopRequested
        End Get
    End Property

    ''' <summary>
    ''' Process is this object, because ThreadProcess passes Me to the stored subroutine.
    ''' </summary>
    Private Sub BackgroundThread(Process As BackgroundProcessReporter)
        Do
            Dim Task As BackgroundTask = Nothing

            SyncLock m_Monitor
                If m_Queue.Count > 0 Then
                    ' Progress is counted in tasks. After an idle reset to 0 of 0 with 3 tasks
                    ' queued, the steps are 0 of 3, then 1 of 3, then 2 of 3. Tasks queued during
                    ' the run grow the total through the Max.
                    Dim P = Process.ProgressTracker.Position
                    Dim T = Process.ProgressTracker.Total
                    Dim I = If(T = 0, 0, P + 1)

                    Dim NewT = Math.Max(T, I + m_Queue.Count)

                    ' Each task gets a fresh nested tracker, which its Run can fill to report
                    ' progress within its step.
                    Process.ProgressTracker.SetProgress(DefaultStatus, I, NewT, New ProgressTracker)

                    Task = Dequeue()
                    m_Working = True
                Else
                    If m_StopRequested Then
                        Process.ProgressTracker.SetProgress("", 0, 0)
                        Exit Do
                    Else
                        Process.ProgressTracker.SetProgress("", 0, 0)
                        ' Waiting releases the lock until QueueTask or RequestStop pulses it, and
                        ' then the loop checks the queue again.
                        Monitor.Wait(m_Monitor)
                    End If
                End If
            End SyncLock

            If Task IsNot Nothing Then
                Task.SetRunning()
                m_Working = True
                ' Publishes m_Working to threads that read Busy.
                Thread.MemoryBarrier()

                If m_SignalControl IsNot Nothing Then m_SignalControl.Signal()
                Try
                    Try
                        Task.Run(Me)
                    Catch ex As Exception
                        ' A failing task is only logged, so the loop continues with the next task.
                        Process.Log.LogException(ex)
                    End Try
                Finally
                    Task.SetCompleted()
                    m_Working = False
                    Thread.MemoryBarrier()
                    If m_SignalControl IsNot Nothing Then m_SignalControl.Signal()
                End Try
            End If
        Loop
    End Sub

    ''' <summary>
    ''' The message shown for each task's step. Subclasses override it.
    ''' </summary>
    Public Overridable ReadOnly Property DefaultStatus As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property Busy As Boolean

        Get
            SyncLock m_Monitor
                Thread.MemoryBarrier()
                ' True from the moment a task is queued until the last task finishes.
                Return m_Working OrElse m_Queue.Count() > 0
            End SyncLock
        End Get

    End Property

End Class
End Namespace
