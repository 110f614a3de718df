' Sets up the activity list screen: it names the item type, declares which columns can be filtered
' and where their choices come from, and supplies the queries behind the list. The constructor
' fills the filter field list, which must be in place before any filtering runs. Loading the
' filter columns and loading the data both create a fresh Queries object for the current user and
' keep the running task, so callers can bind to its result once it finishes.
Imports System.Windows.Input
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces
Public Class ActivityListViewModel
    Inherits ListViewModel
    ''' <summary>
    ''' Returns False unconditionally, so activity lists never switch on local ranking.
    ''' </summary>
    Protected Overrides ReadOnly Property LocalRanking() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Shared Overloads ReadOnly Property BlankCaption() As String
        Get
            Return "Activity List"
        End Get
    End Property
    Public Sub New(ByVal User As IUser)
        MyBase.New(User, True)
        _ItemType = ACCTivateAppInterfaces.DataPresentationTypes.dptActivity

        _NewItemTypeName = "Business Activity"
        _ItemTypeNamePlural = "Activities"
        _CanAddNew = True
        ' Fields marked True get their choices from a SQL query that returns a Value column from
        ' rows where Active=1. Completed is marked False and gives a fixed comma-separated list
        ' instead. ActivityID is also marked False, with an empty source.
        With Me.FilterInfo.FieldValueList
            .Add("ActivityID", False, "")
            .Add("ActivityType", True, "SELECT Description AS [Value] FROM tbIssueType WHERE Active=1")
            .Add("CodeDescription", True, "SELECT Description AS [Value] FROM tbIssueCode WHERE Active=1")
            .Add("Priority", True, "SELECT Description AS [Value] FROM tbIssuePriorityCode WHERE Active=1")
            .Add("Resolution", True, "SELECT Description AS [Value] FROM tbIssueResolutionCode WHERE Active=1")
            .Add("Status", True, "SELECT Description AS [Value] FROM tbIssueStatusCode WHERE Active=1")
            .Add("Completed", False, "No,Yes")
            .Add("AssignedTo", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("OpenedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("PromisedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("AppointmentBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("ClosedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("LastActionBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
        End With
    End Sub
    Public Overrides ReadOnly Property OpenItem As System.Windows.Input.RoutedCommand
        Get
            Return PresentationCommands.OpenActivity
        End Get
    End Property

    Protected Overrides Sub DoQueryFilterColumns()
        Dim q As New ACCTivate.DataPresentation.Queries(_User)
        ' The shared cancellation token lets the pending column query be cancelled.
        Me.FilterColumns = New NotifyTaskCompletion(Of DataTable)(q.GetActivityFilterColumnsAsync(_CTSourceMeta.Token))
    End Sub
    Protected Overrides Sub DoQueryData()
        Dim q As New ACCTivate.DataPresentation.Queries(_User)
        ' The current filter text, filter expression and sort order are read once here. The count
        ' and list query methods are passed as delegates, so PresentationListProvider decides when
        ' to run each one.
        _ListDataPending = New NotifyTaskCompletionCollection(New PresentationListProvider(Me._User, Me.FilterString, Me.FilterExpression, Me.SortAscending, AddressOf q.GetActivityCountAsync, AddressOf q.GetActivityListAsync))
    End Sub
    Private _PanelColumns As String() = ACCTivate.DataPresentation.Queries.ActivityPanelColumns
    Public Overrides ReadOnly Property PanelColumns() As String()
        Get
            Return _PanelColumns
        End Get
    End Property
End Class
