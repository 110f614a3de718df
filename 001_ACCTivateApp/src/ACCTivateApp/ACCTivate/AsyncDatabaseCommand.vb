Imports System.Threading

Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Runs one query on a worker thread and shows itself as a loading notice meanwhile. DataLoaded
    ''' (with the DataTable) or ExceptionThrown is raised on the thread that started the query;
    ''' Cancel drops the answer of the running query.
    ''' </summary>
    Public Class AsyncDatabaseCommand
        Inherits UserControlAcct

        ''' <summary>
        ''' Raised through the posted Finish call with the loaded DataTable typed as Object; by the
        ''' time handlers run, RowCount already holds that table's row count.
        ''' </summary>
        Public Event DataLoaded(ByVal TableObj As Object)
        Public Event ExceptionThrown(ByVal Ex As Exception)

        ''' <summary>
        ''' Run number shared by StartCommand, Cancel and Finish. Each start or cancel increments
        ''' it, and a finished query reports only if the number it captured still equals this field.
        ''' </summary>
        Private m_Run As Integer
        Private m_Command As SqlClient.SqlCommand
        Private m_RowCount As Integer

        Public Sub New()
            Controls.Add(New Label With {.Text = "Loading...", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
        End Sub

        Public Property ForegroundColor() As Integer
            Get
                Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
            End Get
            Set(ByVal value As Integer)
                MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
            End Set
        End Property

        Public Property BackgroundColor() As Integer
            Get
                Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
            End Get
            Set(ByVal value As Integer)
                MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
            End Set
        End Property

        Public ReadOnly Property CommandText As String
            Get
                ' Empty until the first StartCommand, then the text of the latest command, which
                ' stays in place after Cancel.
                Return If(m_Command Is Nothing, "", m_Command.CommandText)
            End Get
        End Property

        ''' <summary> Rows of the last table loaded. </summary>
        Public ReadOnly Property RowCount As Integer
            Get
                Return m_RowCount
            End Get
        End Property

        Public Sub Start(ByVal User As User, ByVal Sql As String)
            ' Wraps the text in a new SqlCommand that has no parameters and no connection; the
            ' session opened inside StartCommand supplies the connection.
            StartCommand(User, New SqlClient.SqlCommand(Sql))
        End Sub

        Public Sub StartCommand(ByVal User As User, ByVal Command As SqlClient.SqlCommand)
            ' The incremented value is captured before the task starts, so an earlier query that
            ' is still running fails the comparison in Finish and its answer is dropped.
            Dim Run = Interlocked.Increment(m_Run)
            m_Command = Command
            ' With no current context, a plain SynchronizationContext posts to the thread pool, so
            ' the events then arrive on a pool thread rather than the caller's thread.
            Dim Context = If(SynchronizationContext.Current, New SynchronizationContext)
            Task.Run(Sub()
                         Dim Result As Object
                         ' Any failure, including one while opening the session, becomes the
                         ' result instead of faulting the task, so it reaches ExceptionThrown.
                         Try
                             Using s As Session = User.OpenSession()
                                 Result = s.Connections.ReturnDataTable(Command, "Table")
                             End Using
                         Catch ex As Exception
                             Result = ex
                         End Try
                         ' Posting hands Finish to the captured context, so the events and the
                         ' RowCount update happen there and not on the worker.
                         Context.Post(Sub() Finish(Run, Result), Nothing)
                     End Sub)
        End Sub

        Private Sub Finish(ByVal Run As Integer, ByVal Result As Object)
            ' Example: start run 1, then start run 2, then run 1 completes. Because 1 differs from
            ' 2, nothing is raised for run 1.
            If Run <> m_Run Then Return
            If TypeOf Result Is Exception Then
                RaiseEvent ExceptionThrown(CType(Result, Exception))
            Else
                m_RowCount = CType(Result, DataTable).Rows.Count
                RaiseEvent DataLoaded(Result)
            End If
        End Sub

        Public Sub Cancel()
            ' Only advances the run number. The query keeps running, and its answer is ignored
            ' when it arrives.
            Interlocked.Increment(m_Run)
        End Sub
    End Class
End Namespace
