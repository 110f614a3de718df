Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Namespace ACCTivateApp.ACCTivate

<ComClass(AsyncPagingDatasource.ClassId, AsyncPagingDatasource.InterfaceId, AsyncPagingDatasource.EventsId)> _
<ComVisible(True)> _
Partial Public Class AsyncPagingDatasource
    Public Const ClassId As String = "99D483B5-AEAB-4B45-9417-EE0236FB6252"
    Public Const InterfaceId As String = "582100A8-BE15-41DD-BEC1-9A3A5D90345B"
    Public Const EventsId As String = "D3E9CB8C-7847-4B14-9B0B-86EB395AA47F"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#Region "COM Registration"
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ' This runs at COM registration, and Unregister reverses it.
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' These events have no arguments, so COM hosts can handle them without .NET event argument
    ''' types.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub
#End Region

#Region "Properties"
#Region "Display"
    ''' <summary>
    ''' Re-declared so the ComClass interface includes it. ComClass exposes only members declared on
    ''' this class.
    ''' </summary>
    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' COM hosts pass colours as OLE_COLOR integers, which are converted to and from
    ''' System.Drawing.Color.
    ''' </summary>
    Public Property ForegroundColor As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(Me.ForeColor)
        End Get
        Set(ByVal value As Integer)
            Me.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(Me.BackColor)
        End Get
        Set(ByVal value As Integer)
            Me.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            ' Control doesn't support background image but VB won't allow us to disable the property at design time.
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            ' The base image is always cleared, and the getter always returns Nothing.
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
#End Region
#End Region

#Region "Public Events"
    ''' <summary>
    ''' These are raised from the command handlers below.
    ''' </summary>
    Public Event DataLoaded()
    Public Event CountUpdated(Count As Integer, CountComplete As Boolean)
    Public Event ExceptionThrown(Ex As Exception)

#End Region

#Region "Public Classes"
    ''' <summary>
    ''' The settings are immutable and both SQL strings are built once here. RunB compares these
    ''' strings to decide whether a request matches the running one.
    ''' </summary>
    Public Class AsyncPagingParameters

        Public Sub New(ByVal Query As String, ByVal Columns As String, ByVal Filter As String, ByVal Sort As String, ByVal StartRow As Integer, ByVal RowCount As Integer, Optional ByVal CountQuery As String = "")
            m_Query = Query
            m_Columns = Columns
            m_Filter = Filter
            m_Sort = Sort
            m_StartRow = StartRow
            m_RowCount = RowCount
            m_CountQuery = CountQuery
            ' A blank CountQuery falls back to the main query, and the filter applies in both
            ' cases.
            m_CountSql = Common.Lookup_GetCountSql(If(CountQuery <> "", CountQuery, m_Query), m_Filter)
            m_DataSql = Common.Lookup_GetDataSql(m_Query, m_Columns, m_Filter, m_Sort, m_StartRow, m_RowCount, False)
        End Sub

        Public Sub New(ByVal Previous As AsyncPagingParameters, ByVal StartRow As Integer, ByVal RowCount As Integer)
            ' CountQuery is passed on too, so the count SQL stays the same.
            Me.New(Previous.Query, Previous.Columns, Previous.Filter, Previous.Sort, StartRow, RowCount, Previous.m_CountQuery)
        End Sub

        Private m_Query As String
        Private m_Columns As String
        Private m_Filter As String
        Private m_Sort As String
        Private m_StartRow As Integer
        Private m_RowCount As Integer
        Private m_CountQuery As String
        Private m_CountSql As String
        Private m_DataSql As String

        Public ReadOnly Property Query As String
            Get
                Return m_Query
            End Get
        End Property
        Public ReadOnly Property Columns As String
            Get
                Return m_Columns
            End Get
        End Property
        Public ReadOnly Property Filter As String
            Get
                Return m_Filter
            End Get
        End Property
        Public ReadOnly Property Sort As String
            Get
                Return m_Sort
            End Get
        End Property
        Public ReadOnly Property StartRow As Integer
            Get
                Return m_StartRow
            End Get
        End Property
        Public ReadOnly Property RowCount As Integer
            Get
                Return m_RowCount
            End Get
        End Property
        Public ReadOnly Property CountSql As String
            Get
                Return m_CountSql
            End Get
        End Property
        Public ReadOnly Property DataSql As String
            Get
                Return m_DataSql
            End Get
        End Property
    End Class

#End Region

#Region "Private Properties"
    Private m_User As User
    Private m_Parameters As AsyncPagingParameters
    Private m_DataReady As Boolean 'True when Data table available
    Private m_Data As PagingResults
    Private m_CountComplete As Boolean
    Private m_RecordCount As Integer
    Private m_DataCommandRunning As Boolean
    Private m_CountCommandRunning As Boolean
#End Region

    ' Start a data query. There may also be a count query running. If the Rows loaded are not suitable then the host can call rerun to get a suitable block.
    ' User - User object to run query with (security, language etc.)
    ' Query - either table name or sql query. Do not put "SELECT * FROM" in this parameter.
    ' Columns - a comma separated list of column names to be returned
    ' Filter - used to select only the rows we want, e.g "ImportStatus < 100" will exclude finished rows.
    '          Use filter in this parameter rather than in the Query. Don't put "WHERE" 
    ' Sort - set the column(s) used to sort the rows.
    ' StartRow - the index of the first row to be brought across from the database.
    ' RowCount - max number of rows to bring across from the database.
    ' CountQuery - usually left blank. Normally the count query is based on the filter.

    Private Sub CountCommand_DataLoaded(TableObj As Object) Handles CountCommand.DataLoaded
        Dim Table As DataTable = TableObj
        m_CountCommandRunning = False
        m_CountComplete = True
        ' The count query must return at least one row, with an Integer in the first column.
        m_RecordCount = Table.Rows(0).Field(Of Integer)(0)
        ' m_Data was set by the data handler that started this count. The block and its start row
        ' are kept, and only the totals are replaced.
        m_Data = New PagingResults(m_Data.Table, m_Data.StartRow, m_RecordCount, m_CountComplete)
        RaiseEvent CountUpdated(m_RecordCount, m_CountComplete)
    End Sub

    Private Sub CountCommand_ExceptionThrown(Ex As Exception) Handles CountCommand.ExceptionThrown
        RaiseEvent ExceptionThrown(New ComInteropException(Ex))
    End Sub

    Private Sub DataCommand_DataLoaded(TableObj As Object) Handles DataCommand.DataLoaded
        Dim Table As DataTable = TableObj
        m_DataCommandRunning = False
        m_DataReady = True

        ' If new sql (data query) has a count, use it to set total record count 
        If Table.Columns.Contains("_RowCount") And DataCommand.RowCount > 0 Then
            m_RecordCount = Table.Rows(0).Field(Of Integer)("_RowCount")
            m_CountComplete = True
        Else
            ' Otherwise, calculate total record count:
            ' If this block is not full, we have detected the end of the datasource, i.e. total rows = start row + row count.
            If (DataCommand.RowCount > 0 And DataCommand.RowCount < m_Parameters.RowCount) Or (DataCommand.RowCount = 0 And m_Parameters.StartRow = 0) Then
                m_RecordCount = m_Parameters.StartRow + DataCommand.RowCount
                m_CountComplete = True
            ElseIf Not (m_CountComplete) Then
                ' Run the count query if we have one.
                If CountSql <> "" Then
                    ' A provisional total of at least StartRow plus the rows received is shown
                    ' while the count query runs. CountComplete stays False until that query
                    ' returns.
                    m_RecordCount = m_Parameters.StartRow + DataCommand.RowCount
                    CountCommand.Start(m_User, CountSql)
                    m_CountCommandRunning = True
                End If

            End If
        End If

        m_Data = New PagingResults(Table, m_Parameters.StartRow, m_RecordCount, m_CountComplete)
        ' Totals are reported before DataLoaded, so a DataLoaded handler already sees the new
        ' RecordCount.
        RaiseEvent CountUpdated(m_RecordCount, m_CountComplete)
        RaiseEvent DataLoaded()

    End Sub

    Private Sub DataCommand_ExceptionThrown(Ex As Exception) Handles DataCommand.ExceptionThrown
        RaiseEvent ExceptionThrown(New ComInteropException(Ex))
    End Sub


#Region "Public Methods"
    Private Sub RunB(User As User, ForceCountRequery As Boolean, Parameters As AsyncPagingParameters)
        If Running Then

            ' Same query already running: report what we have and return.
            If Not ForceCountRequery AndAlso m_Parameters.StartRow = Parameters.StartRow AndAlso m_Parameters.RowCount = Parameters.RowCount AndAlso m_Parameters.CountSql = Parameters.CountSql AndAlso m_Parameters.DataSql = Parameters.DataSql Then
                ' The same request is already in flight, so whatever has arrived is reported again
                ' rather than starting another query. CountUpdated is only repeated once the count
                ' is complete.
                If m_DataReady Then RaiseEvent DataLoaded()
                If m_CountComplete Then RaiseEvent CountUpdated(m_RecordCount, m_CountComplete)
                Exit Sub

            Else
                ' If running but not the same query, cancel any running queries then requery.
                If ForceCountRequery OrElse m_Parameters.CountSql <> Parameters.CountSql Then CountCommand.Cancel() : m_RecordCount = 0 : m_CountComplete = False
                DataCommand.Cancel()

                m_DataCommandRunning = False
                m_CountCommandRunning = False
            End If

            ' Not running currently
        Else
            ' Unless count query forced or SQL changed, keep the old totals so that we can 
            ' tell the user how many records are currently in the datasource.
            If ForceCountRequery OrElse m_Parameters Is Nothing OrElse m_Parameters.CountSql <> Parameters.CountSql Then m_RecordCount = 0 : m_CountComplete = False
        End If

        ' Run the data query; the count query is started once the data has loaded if needed.
        m_User = User
        ' m_Parameters must be set before DataCommand.Start, because the DataSql property reads
        ' the SQL from it.
        m_Parameters = Parameters
        m_DataReady = False
        m_DataCommandRunning = True
        DataCommand.Start(m_User, DataSql)
        Debug.Print("Starting Query records " & Parameters.StartRow & " + " & Parameters.RowCount)
    End Sub

    Public Sub Run(User As User, ForceCountRequery As Boolean, Query As String, Columns As String, Filter As String, Sort As String, StartRow As Integer, RowCount As Integer, Optional CountQuery As String = "")
        RunB(User, ForceCountRequery, New AsyncPagingParameters(Query, Columns, Filter, Sort, StartRow, RowCount, CountQuery))
    End Sub

    Public Sub Rerun(ForceCountRequery As Boolean, StartRow As Integer, RowCount As Integer)
        ' This needs an earlier Run. It reuses that run's user, query, columns, filter and sort.
        RunB(m_User, ForceCountRequery, New AsyncPagingParameters(m_Parameters, StartRow, RowCount))
    End Sub

    ' The count SQL is not guaranteed to be still running when the record count arrives. 
    ' This function allows the Host to check whether the result it receives can be set as
    ' the max number of records - the old CountSql may be finished or may still be running
    ' BUT returning a valid result but with a different CountSql to the one currently configured
    ' in this control. In which case it is discarded.
    ' We also return False if the count has not yet arrived as the total is not yet known.
    Public Function CountSqlStillValid(CountSql As String) As Boolean
        Return m_CountComplete And CountCommand.CommandText = CountSql
    End Function

    ' Returns True if either of the queries (count and data) is running.
    Public ReadOnly Property Running As Boolean
        Get
            ' Either flag keeps this True, so a new request made during a count query goes through
            ' the cancel-or-reuse path in RunB.
            Return m_DataCommandRunning Or m_CountCommandRunning
        End Get
    End Property


    Public ReadOnly Property DataSql As String
        Get
            Return If(m_Parameters Is Nothing, "", m_Parameters.DataSql)
        End Get
    End Property

    Public ReadOnly Property CountSql As String
        Get
            Return If(m_Parameters Is Nothing, "", m_Parameters.CountSql)
        End Get
    End Property

    Public ReadOnly Property DataReady As Boolean
        Get
            Return m_DataReady
        End Get
    End Property


    Public ReadOnly Property DataTable As Object
        Get
            ' Data table needs to be declared as an object for now
            Return If(m_Data Is Nothing, Nothing, m_Data.Table)
        End Get
    End Property

    Public ReadOnly Property DataStartRow As Integer
        Get
            Return If(m_Data Is Nothing, 0, m_Data.StartRow)
        End Get
    End Property

    Public Property CountComplete As Boolean
        Get
            Return m_CountComplete
        End Get
        Set(value As Boolean)
            ' The host may set this directly. While it is True, RecordCount caps which rows are
            ' treated as loadable and how long a range may be.
            m_CountComplete = value
        End Set
    End Property

    Public ReadOnly Property RecordCount As Integer
        Get
            Return m_RecordCount
        End Get
    End Property

    Public ReadOnly Property StartRow As Integer
        Get
            Return If(m_Parameters Is Nothing, 0, m_Parameters.StartRow)
        End Get
    End Property

    Public ReadOnly Property RequestedCount As Integer
        Get
            Return If(m_Parameters Is Nothing, 0, m_Parameters.RowCount)
        End Get
    End Property

    Public Sub Cancel()
        ' Flags are cleared before cancelling. The loaded block and the totals are kept.
        m_DataCommandRunning = False
        m_CountCommandRunning = False
        CountCommand.Cancel()
        DataCommand.Cancel()
    End Sub


#End Region

#Region "Load Range Helper Methods"
    Private Function RowLoaded(Row As Integer) As Boolean
        ' This is a half-open range. StartRow 200 with RowCount 100 covers rows 200 to 299.
        Return Row >= m_Parameters.StartRow AndAlso Row < m_Parameters.StartRow + m_Parameters.RowCount
    End Function

    Private Function RowLoadable(Row As Integer) As Boolean
        ' While the total is unknown, any non-negative row is treated as loadable.
        Return Row >= 0 AndAlso (Not (m_CountComplete) OrElse Row < m_RecordCount)
    End Function


#End Region

    ' Start off a data load and record count update.
    Public Sub LoadRow(Row As Integer)
        If m_Parameters Is Nothing Then Exit Sub

        ' Check if row not already loaded and row in range.
        If Not RowLoaded(Row) AndAlso RowLoadable(Row) Then
            'Put the row in the middle of the block.
            Dim StartRow As Integer = Row - (m_Parameters.RowCount \ 2)
            StartRow = Math.Max(StartRow, 0)
            LoadRange(False, StartRow, m_Parameters.RowCount)
        End If
    End Sub

    ' A method to correct a possibly negative start row and the row count
    ' Not public
    Private Sub NormalizeRange(ByRef StartRow As Integer, ByRef RowCount As Integer)
        ' A negative start shortens the block by the same amount. StartRow -20 with RowCount 100
        ' becomes StartRow 0 with RowCount 80.
        If StartRow < 0 Then
            RowCount += StartRow
            StartRow = 0
        End If
        ' Once the total is known, the block is capped at the last record. StartRow 120 with
        ' RowCount 100 and 150 records gives RowCount 30.
        If m_CountComplete Then RowCount = Math.Min(RowCount, m_RecordCount - StartRow)
    End Sub


    ' May be a requery
    ' Checks if the range is already loaded and calls RunB if necessary
    Public Function LoadRange(ForceRequery As Boolean, StartRow As Integer, RowCount As Integer) As Boolean
        If m_Parameters Is Nothing Then Return False

        ' Convert to positive start row (prevent exceptions)
        ' Bring row count down by that amount
        Dim IntendedRowCount As Integer = RowCount
        NormalizeRange(StartRow, IntendedRowCount)
        If IntendedRowCount <= 0 Then Return False

        ' Check both start and end row to see if the entire range is already within the block in hand.
        ' If not, requery.
        If ForceRequery OrElse Not RowLoaded(StartRow) AndAlso RowLoadable(StartRow) OrElse Not RowLoaded(StartRow + IntendedRowCount - 1) AndAlso RowLoadable(StartRow + IntendedRowCount - 1) Then
            ' One of the rows isn't loaded. Load it.
            RunB(m_User, ForceRequery, New AsyncPagingParameters(m_Parameters, StartRow, IntendedRowCount))
            ' True only when a new query was started.
            LoadRange = True
        End If

    End Function

    ' Rerun the last query.
    Public Sub RefreshData()
        RunB(m_User, True, m_Parameters)
    End Sub

    Public Function GetMetadataSql(Query As String, Columns As String) As String
        ' This only builds the query text for the columns, with no filter or sort. It does not run
        ' it.
        Return Common.Lookup_GetDataSql(Query, Columns, "", "", 0, 0, False)
    End Function

    ' Synchronous method for grabbing a table, e.g. metadata, while data/count is running async.
    ' It blocks the calling thread while it is waiting for the database connection.
    Public Function GetTable(User As User, Sql As String, TableName As String) As Object
        ' The session is closed by Using even if the query throws. This call blocks until the
        ' table is returned.
        Using s As Session = User.OpenSession(15)
            Return s.Connections.ReturnDataTable(Sql, TableName, False)
        End Using
    End Function

    Public ReadOnly Property PagingResults As PagingResults
        Get
            Return m_Data
        End Get
    End Property

    ' Returns the row if it is loaded; otherwise optionally starts loading it and returns Nothing.
    Public Function GetRow(Row As Integer, LoadIfNotLoaded As Boolean) As Object
        If Not (m_Data Is Nothing) Then
            ' A row outside the loaded block yields Nothing here. It is then optionally loaded in
            ' the background.
            Dim RowData As DataRow = m_Data(Row)
            If Not RowData Is Nothing Then Return RowData
        End If
        If LoadIfNotLoaded Then LoadRow(Row)
        Return Nothing
    End Function

#Region "Overrides"

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    ' Override windows procedure to handle WM_SETFOCUS, WM_PARENTNOTIFY and WM_DESTROY messages. This allows validation to be called
    ' if focus is set using the API (SetFocus).

    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_SETFOCUS As Int32 = 7
        Const WM_PARENTNOTIFY As Int32 = 528
        Const WM_DESTROY As Int32 = 2
        If m.Msg = WM_SETFOCUS Then
            Me.OnEnter(New EventArgs())
        ElseIf ((m.Msg = WM_PARENTNOTIFY) AndAlso _
                ((m.WParam.ToInt32() = &H201) OrElse _
                (m.WParam.ToInt32() = &H204))) Then
            ' Ensure that the control actually has the focus
            ' in case the user handled the mouse click event
            ' and is now preventing the focus from being set.
            If Not Me.ContainsFocus Then
                Me.OnEnter(New EventArgs())
            End If
        ElseIf m.Msg = WM_DESTROY Then
            ' The Disposing check stops this from re-entering when the destroy message comes from
            ' Dispose itself.
            If Not (Me.IsDisposed) AndAlso Not (Me.Disposing) Then
                ' If WM_DESTROY has been received and we are not already disposing, then dispose
                ' immediately (this will allow us to release references so we aren't holding
                ' ActiveX controls in memory unintentionally).
                MyBase.Dispose()
                GC.Collect()
            End If
        End If

        MyBase.WndProc(m)
    End Sub

    ' Wire up validation handlers for child controls when they are added.

    Private Sub InteropUserControl_ControlAdded(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf Me.ValidationHandler)
    End Sub


    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This runs only once focus has left the whole control. If validation is cancelled, focus
        ' goes back to the active child.
        If Not (Me.ContainsFocus()) Then
            OnLeave(e)
            If CausesValidation Then
                Dim ce As New CancelEventArgs
                Me.OnValidating(ce)
                If ce.Cancel AndAlso Not ActiveControl Is Nothing Then
                    ActiveControl.Focus()
                Else
                    Me.OnValidated(e)
                End If
            End If
        End If
    End Sub


#End Region

End Class
End Namespace
