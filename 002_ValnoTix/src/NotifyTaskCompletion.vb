' Wraps a Task(Of TResult) so that bindable UI can watch how it ends. The getters read straight
' from the task. One round of PropertyChanged notifications is raised once the task finishes. The
' constructor raises that round at once for a task that is already finished; otherwise it starts
' WatchTaskAsync, which awaits the task and then calls RaiseEvents. Data is a caller payload
' carried alongside the task and never read here.
Imports System.ComponentModel

Public NotInheritable Class NotifyTaskCompletion(Of TResult)
    Implements INotifyPropertyChanged

    Public ReadOnly Property Task As Task(Of TResult)
    Public Property Data As Object
    Public ReadOnly Property Result As TResult
        Get
            ' Checks the status first because Task.Result blocks until the task ends and throws
            ' for faulted or canceled tasks; any status other than RanToCompletion gives the
            ' default value of TResult.
            If Task.Status <> TaskStatus.RanToCompletion Then
                Return Nothing
            End If
            Return Task.Result
        End Get
    End Property

    Public ReadOnly Property Status As TaskStatus
        Get
            Return Task.Status
        End Get
    End Property

    Public ReadOnly Property IsCompleted As Boolean
        Get
            Return Task.IsCompleted
        End Get
    End Property

    Public ReadOnly Property IsNotCompleted As Boolean
        Get
            Return Not Task.IsCompleted
        End Get
    End Property

    Public ReadOnly Property IsSuccessfullyCompleted As Boolean
        Get
            Return Task.Status = TaskStatus.RanToCompletion
        End Get
    End Property

    Public ReadOnly Property IsCanceled As Boolean
        Get
            Return Task.IsCanceled
        End Get
    End Property

    Public ReadOnly Property IsFaulted As Boolean
        Get
            Return Task.IsFaulted
        End Get
    End Property

    Public ReadOnly Property Exception As AggregateException
        Get
            Return Task.Exception
        End Get
    End Property

    Public ReadOnly Property InnerException As Exception
        Get
            ' Task.Exception is Nothing unless the task faulted, so this property and ErrorMessage
            ' give Nothing for running, successful or canceled tasks.
            Return If(Exception Is Nothing, Nothing, Exception.InnerException)
        End Get
    End Property

    Public ReadOnly Property ErrorMessage As String
        Get
            Return If(InnerException Is Nothing, Nothing, InnerException.Message)
        End Get
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New(Task As Task(Of TResult))
        Call Me.New(Task, Nothing)
    End Sub

    Public Sub New(Task As Task(Of TResult), PropertyChangedHandler As PropertyChangedEventHandler)
        Call Me.New(Task, Nothing, PropertyChangedHandler)
    End Sub

    Public Sub New(Task As Task(Of TResult), Data As Object, PropertyChangedHandler As PropertyChangedEventHandler)
        _Task = Task
        Me.Data = Data
        ' The handler is attached before the completion check so it also receives the events
        ' raised synchronously below for an already-finished task; handlers added after
        ' construction miss that round.
        If PropertyChangedHandler IsNot Nothing Then AddHandler PropertyChanged, PropertyChangedHandler
        If Not Task.IsCompleted Then
            ' The returned task is only held in a local and is not awaited, so the constructor
            ' returns while the watch goes on.
            Dim watcher As Task = WatchTaskAsync(Task)
        Else
            RaiseEvents()
        End If

    End Sub

    Private Sub RaiseEvents()
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Status"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsCompleted"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsNotCompleted"))
        ' Only the properties that match the actual outcome are announced. For example, a faulted
        ' task raises the four error properties but not Result.
        If Task.IsCanceled Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsCanceled"))
        ElseIf Task.IsFaulted Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsFaulted"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Exception"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("InnerException"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ErrorMessage"))
        Else
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsSuccessfullyCompleted"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Result"))
        End If
    End Sub

    Private Async Function WatchTaskAsync(Task As Task) As Task
        Try
            ' Any exception is swallowed here because the fault stays readable through IsFaulted,
            ' Exception and ErrorMessage; without the catch the failure would skip RaiseEvents.
            Await Task
        Catch
        End Try
        RaiseEvents()
    End Function
End Class
