' Gives background work a read-only view of a BackgroundProcessReporter's progress tracker, log,
' cancel flag, rollback-on-warnings setting and questions. Every getter reads through to the
' reporter when it is called. Nothing is cached here, so later changes on the reporter show up at
' once.
Namespace ACCTivateApp.ACCTivate
Public Class BackgroundProcessManager
    ''' <summary>
    ''' Every property dereferences this, so a Nothing reporter makes each getter throw
    ''' NullReferenceException.
    ''' </summary>
    Dim BackgroundProcess As BackgroundProcessReporter

    Friend Sub New(BackgroundProcess As BackgroundProcessReporter)
        Me.BackgroundProcess = BackgroundProcess
    End Sub
    
    Public ReadOnly Property ProgressTracker As ProgressTracker
        Get
            Return Me.BackgroundProcess.m_ProgressTracker
        End Get
    End Property

    Private ReadOnly Property ProgressTracker_ComInterop As ACCTivateApp.ACCTivateAppInterfaces.IProgressTracker
        Get
            Return Me.ProgressTracker
        End Get
    End Property

    Public ReadOnly Property Log As ACCTivate.DataExchange.Log
        Get
            Return Me.BackgroundProcess.m_Log
        End Get
    End Property
    
    Public ReadOnly Property Canceled As Boolean
        Get
            Return Me.BackgroundProcess.Canceled
        End Get
    End Property
    
    Private ReadOnly Property Log_ComInterop As ACCTivateApp.ACCTivateAppInterfaces.IDataExchangeLog
        Get
            ' DirectCast throws InvalidCastException if the log object does not implement the
            ' interop interface.
            Return DirectCast(Me.Log, ACCTivateAppInterfaces.IDataExchangeLog)
        End Get
    End Property

    Public ReadOnly Property RollbackOnWarnings As Boolean
        Get
            Return (Me.BackgroundProcess.m_RollbackOnWarnings)
        End Get
    End Property

    Public ReadOnly Property Questions As ACCTivate.Questions
        Get
            Return Me.BackgroundProcess.m_Questions
        End Get
    End Property
    
End Class
End Namespace
