' Loads one business activity's detail data set in the background and exposes its tables as views
' for XAML binding, alongside a filterable timeline and a list of report choices. IDChanged starts
' both the detail query and a new timeline query, and the detail handler fills the views and adds
' navigation columns to the related items. It then raises change notifications for every derived
' property. The report list is queried from the constructor independently of the activity, and its
' completion raises notifications only for the report properties. Timeline type selections are
' restored at construction and saved whenever the filter property is set.
Imports System.ComponentModel
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Media

Public Class ActivityDetailViewModel
    Inherits DetailViewModel
    Implements ITimelineViewModel, ICustomFieldViewModel

    ''' <summary>
    ''' Guid copy of the base ID; the detail query and the timeline provider both use it.
    ''' </summary>
    Private _IDNativeType As Guid
    ''' <summary>
    ''' First row of the Activity table, or Nothing when the query returned no activity row.
    ''' </summary>
    Private _Activity As DataRowView
    Private _RelatedItems As DataView
    ''' <summary>
    ''' Customer (C) and customer-location (CL) rows of RelatedItems, sorted by XrefType then Name;
    ''' Nothing when there are no related items or no activity.
    ''' </summary>
    Private _RelatedCustomersAndLocs As DataView
    Private _TimeItems As DataView
    Private _MaterialItems As DataView
    ''' <summary>
    ''' Pairs of report id (Item1) and report name (Item2), as read by DefaultReportID and
    ''' DefaultReportName.
    ''' </summary>
    Private WithEvents _ReportList As NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))
    ''' <summary>
    ''' Replaced by each QueryTimeline call; WithEvents moves the Handles subscriptions to the new
    ''' instance.
    ''' </summary>
    Private WithEvents _Timeline As NotifyTaskCompletionCollection
    Private WithEvents _Transactions As NotifyTaskCompletionCollection
    Private _CustomFields As List(Of CustomFieldInfo)

#Region "Convenience Properties for XAML Bindings"
    Public ReadOnly Property Activity As DataRowView
        Get
            Return _Activity
        End Get
    End Property

    Public ReadOnly Property Timeline As NotifyTaskCompletionCollection Implements ITimelineViewModel.Timeline
        Get
            Return _Timeline
        End Get
    End Property

    Public ReadOnly Property RelatedItems As DataView
        Get
            Return _RelatedItems
        End Get
    End Property

    Public ReadOnly Property RelatedCustomersAndLocs As DataView
        Get
            Return _RelatedCustomersAndLocs
        End Get
    End Property

    ''' <summary>
    ''' Gives a row only when exactly one customer or location is linked. With a null view, ?.Count
    ''' yields Nothing, so the comparison is not True and the Else branch returns Nothing.
    ''' </summary>
    Public ReadOnly Property SingleRelatedCustomerOrLoc As DataRowView
        Get
            If _RelatedCustomersAndLocs?.Count = 1 Then
                Return _RelatedCustomersAndLocs(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' A null view makes the lifted comparison Nothing, which converts to False.
    ''' </summary>
    Public ReadOnly Property HaveRelatedCustomerOrLoc As Boolean
        Get
            Return _RelatedCustomersAndLocs?.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' For example, one C row plus one CL row gives a count of 2, which is enough to show the
    ''' submenu.
    ''' </summary>
    Public ReadOnly Property ShowCreateOrderSubmenu As Boolean
        Get
            Return _RelatedCustomersAndLocs?.Count > 1
        End Get
    End Property

    Public ReadOnly Property TimeItems As DataView
        Get
            Return _TimeItems
        End Get
    End Property

    Public ReadOnly Property MaterialItems As DataView
        Get
            Return _MaterialItems
        End Get
    End Property
    ''' <summary>
    ''' The first report is the default; this is Nothing while the list is loading, after it fails,
    ''' or when it is empty.
    ''' </summary>
    Public ReadOnly Property DefaultReportID As String
        Get
            Return If(ReportList?.Count > 0, ReportList(0).Item1, Nothing)
        End Get
    End Property
    Public ReadOnly Property ReportList As List(Of Tuple(Of String, String))
        Get
            ' Result is read only after successful completion; the inner If turns a Nothing
            ' status, from a missing task, into False.
            Return If(If(_ReportList?.IsSuccessfullyCompleted, False), _ReportList.Result, Nothing)
        End Get
    End Property
    Public ReadOnly Property DefaultReportName As String
        Get
            Return If(ReportList?.Count > 0, ReportList(0).Item2, Nothing)
        End Get
    End Property
#End Region

#Region "Constructor and Initialization"
    Public Sub New(User As IUser, GUIDIssue As Guid)
        MyBase.New(User, DataPresentationTypes.ActivityDetail)
        Dim queries As New ACCTivate.DataPresentation.Queries(User)
        ' Starts at once and does not depend on the activity ID.
        _ReportList = New NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))(queries.GetReportInfoAsync("IssueForm"))
        _TimelineTypes = New TimelineTypeList(queries.GetActivityTimelineTypes)
        ' The filter is restored before ID is assigned, so a timeline query triggered by the
        ' assignment sees the saved selections.
        _TimelineTypeFilter = RestoreTimelineTypeSelections(TimelineTypes)
        ID = GUIDIssue
    End Sub

    Protected Overrides Sub IDChanged()
        ' The Guid copy is taken first because the detail query and QueryTimeline both read it.
        _IDNativeType = _ID
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)
        ' A new result object per ID; the Results_PropertyChanged handler reacts when its Result
        ' arrives.
        _Results = New NotifyTaskCompletion(Of DataSet)(queries.GetActivityDetailAsync(_IDNativeType))
        QueryTimeline()
    End Sub

    Private Sub Results_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Results.PropertyChanged
        'New query result-set came back
        If e.PropertyName = "Result" Then
            ' An empty Activity table clears every field, so bindings show nothing rather than
            ' stale data from a previous ID.
            If _Results.Result.Tables("Activity").Rows.Count > 0 Then
                _Activity = _Results.Result.Tables("Activity").DefaultView(0)
                _RelatedItems = _Results.Result.Tables("RelatedItems").DefaultView
                _TimeItems = _Results.Result.Tables("TimeItems").DefaultView
                _MaterialItems = _Results.Result.Tables("MaterialItems").DefaultView
                _Caption = String.Format("Business Activity {0}", _Activity("ActivityID"))
                _CustomFields = GetCustomFieldInfo(_Results.Result.Tables("CustomFields"))
                ' No related rows sets both views to Nothing, so HaveRelatedCustomerOrLoc and
                ' ShowCreateOrderSubmenu become False.
                If _RelatedItems.Count = 0 Then
                    _RelatedItems = Nothing
                    _RelatedCustomersAndLocs = Nothing
                Else
                    ' Adds the navigation columns to the shared table before the filtered view is
                    ' built over it, so both views expose them.
                    AddExtraRelatedItemsColumns()
                    _RelatedCustomersAndLocs = New DataView(_Results.Result.Tables("RelatedItems"), "XrefType='C' OR XrefType='CL'", "XrefType,Name", DataViewRowState.CurrentRows)
                End If
            Else
                _Activity = Nothing
                _RelatedItems = Nothing
                _RelatedCustomersAndLocs = Nothing
                _TimeItems = Nothing
                _MaterialItems = Nothing
                _CustomFields = Nothing
                _Caption = Nothing
            End If
            ' Notifies every property derived from the result in one pass. ShowSpinner comes from
            ' outside this class and is raised here so it can refresh once the result lands.
            For Each prop In {"Caption",
                              "ShowSpinner",
                              "Activity",
                              "RelatedItems",
                              "RelatedCustomersAndLocs",
                              "SingleRelatedCustomerOrLoc",
                              "HaveRelatedCustomerOrLoc",
                              "ShowCreateOrderSubmenu",
                              "TimeItems",
                              "MaterialItems",
                              "CustomFields"}
                OnPropertyChanged(New PropertyChangedEventArgs(prop))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the columns to the result table itself, so it runs once per new result set; a table
    ''' that already holds these names would reject adding them again.
    ''' </summary>
    Private Sub AddExtraRelatedItemsColumns()
        'Add extra columns for LinkCommand, LinkTarget, IconName
        Dim RelatedItems As DataTable = _Results.Result.Tables("RelatedItems")
        With RelatedItems.Columns
            .Add("LinkCommand", GetType(Input.RoutedCommand))
            .Add("IconName", GetType(String))
            .Add("LinkTarget", GetType(Object))
        End With
        For Each row As DataRow In RelatedItems.Rows
            ' Each row starts with GUIDLinkTarget as its target; only the L case replaces it.
            row("LinkTarget") = row("GUIDLinkTarget")
            ' XrefType picks the command and the icon. A Nothing command marks a row with nowhere
            ' to navigate, and unknown types get no icon either.
            Select Case row.Field(Of String)("XrefType")
                Case "C", "CL"
                    row("LinkCommand") = PresentationCommands.OpenCustomer
                    row("IconName") = "users"
                Case "I"
                    row("LinkCommand") = PresentationCommands.OpenActivity
                    row("IconName") = "notebook2"
                Case "INV"
                    row("LinkCommand") = PresentationCommands.OpenTransaction
                    row("IconName") = "documents_exchange"
                Case "IT"
                    ' Inventory time change -- no info to navigate to
                    row("LinkCommand") = Nothing
                    row("IconName") = "history2"
                Case "J"
                    ' Job -- not yet implemented
                    row("LinkCommand") = Nothing
                    row("IconName") = "system"
                Case "L"
                    ' Link to a web-page or something like that
                    row("LinkCommand") = PresentationCommands.OpenBrowser
                    ' The icon comes from the stored index, for example IconIndex 3 gives
                    ' "cabinet".
                    row("IconName") = GetIconNameByIndex(row.Field(Of Integer)("IconIndex"))
                    ' For web links the target is the description text, because the URL is kept
                    ' there.
                    row("LinkTarget") = row("RelatedItemDescription") ' Bind the URL column in grid
                Case "O"
                    ' Order
                    row("LinkCommand") = PresentationCommands.OpenOrder
                    row("IconName") = "document_text"
                Case "P"
                    ' Product
                    row("LinkCommand") = PresentationCommands.OpenProduct
                    row("IconName") = "tags"
                Case "PL"
                    ' Project -- not yet implemented
                    row("LinkCommand") = Nothing
                    row("IconName") = "shelf_full"
                Case "PO"
                    ' Purchase Order
                    row("LinkCommand") = PresentationCommands.OpenPO
                    row("IconName") = "document_notebook"
                Case "V"
                    row("LinkCommand") = PresentationCommands.OpenVendor
                    row("IconName") = "factory"
                Case "X"
                    row("LinkCommand") = Nothing
                    row("IconName") = "id_card"
                Case "#"
                    ' Bar code gets linked to Product
                    row("LinkCommand") = PresentationCommands.OpenProduct
                    row("IconName") = "barcode"
                Case Else
                    row("LinkCommand") = Nothing
                    row("IconName") = Nothing
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Maps a 1-based index onto the 20 names. For example, 1 gives "earth_link" and 20 gives
    ''' "pin_orange", while 0 or 21 returns Nothing.
    ''' </summary>
    Private Function GetIconNameByIndex(IconNumber As Integer) As String
        Dim IconNames As String() = {"earth_link",
            "document_chart",
            "cabinet",
            "scanner",
            "fax_machine",
            "binocular",
            "selection_find",
            "ticket_yellow",
            "printer",
            "sign_warning_orange",
            "sticky_note_text",
            "hand_touch",
            "calendar",
            "document_notebook",
            "document_notebook_yellow",
            "id_card",
            "tags",
            "message",
            "bug",
            "pin_orange"}
        If IconNumber < 1 OrElse IconNumber > IconNames.Length Then
            Return Nothing
        Else
            Return IconNames(IconNumber - 1)
        End If
    End Function

    Private Sub _Timeline_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Timeline.PropertyChanged
        'When initial load of Timeline completes, raise PropertyChanged for Timeline itself, so all the columns will be regenerated
        If e.PropertyName = "IsLoading" AndAlso _Timeline.IsLoading = False Then
            OnPropertyChanged(New PropertyChangedEventArgs("Timeline"))
            OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
        End If
    End Sub

    Private Sub _ReportList_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ReportList.PropertyChanged
        ' Checking the property name reports the fault once, on the IsFaulted change, and not on
        ' every later notification.
        If _ReportList.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            ProviderException(_ReportList.Exception)
        End If
        ' Only the arrival of Result refreshes the three report properties that depend on it.
        If e.PropertyName = "Result" Then
            For Each prop In {"ReportList", "DefaultReportID", "DefaultReportName"}
                OnPropertyChanged(New PropertyChangedEventArgs(prop))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes a display text and colour for the most urgent date into the row's PriorityDate
    ''' column. Checks run in order: closed, overdue promise, soon promise, overdue due date, soon
    ''' due date, then any promise or due date. For example, no DateClosed and a DatePromised of
    ''' yesterday gives "Promised &lt;date&gt;" in red, even if DateDue is soon.
    ''' </summary>
    Protected Friend Shared Sub PopulateActivityPriorityDate(Row As DataRow)
        Dim Today As Date = DateTime.Today
        Dim PriorityText As String
        Dim PriorityColor As Color
        If Not Row.IsNull("DateClosed") Then
            PriorityText = String.Format("Closed {0:d}", Row.Field(Of DateTime)("DateClosed"))
            PriorityColor = Colors.Black
        ElseIf Not Row.IsNull("DatePromised") AndAlso Row.Field(Of DateTime)("DatePromised") < Today Then
            PriorityText = String.Format("Promised {0:d}", Row.Field(Of DateTime)("DatePromised"))
            PriorityColor = Colors.Red
        ElseIf Not Row.IsNull("DatePromised") AndAlso IsSoon(Row.Field(Of DateTime)("DatePromised")) Then
            PriorityText = String.Format("Promised {0:d}", Row.Field(Of DateTime)("DatePromised"))
            PriorityColor = Colors.Orange
        ElseIf Not Row.IsNull("DateDue") AndAlso Row.Field(Of DateTime)("DateDue") < Today Then
            PriorityText = String.Format("Due {0:d}", Row.Field(Of DateTime)("DateDue"))
            PriorityColor = Colors.Red
        ElseIf Not Row.IsNull("DateDue") AndAlso IsSoon(Row.Field(Of DateTime)("DateDue")) Then
            PriorityText = String.Format("Due {0:d}", Row.Field(Of DateTime)("DateDue"))
            PriorityColor = Colors.Orange
        ElseIf Not Row.IsNull("DatePromised") Then
            PriorityText = String.Format("Promised {0:d}", Row.Field(Of DateTime)("DatePromised"))
            PriorityColor = Colors.Black
        ElseIf Not Row.IsNull("DateDue") Then
            PriorityText = String.Format("Due {0:d}", Row.Field(Of DateTime)("DateDue"))
            PriorityColor = Colors.Black
        Else
            ' With no dates at all, the text is empty and black.
            PriorityText = ""
            PriorityColor = Colors.Black
        End If
        ' The value stored is a tuple of text and brush, which the column must be able to hold.
        Row("PriorityDate") = Tuple.Create(PriorityText, New SolidColorBrush(PriorityColor))
        ' AcceptChanges keeps this computed value from leaving the row marked as modified.
        Row.AcceptChanges()
    End Sub
#End Region

#Region "Timeline Type Filter"
    ''' <summary>
    ''' Restored in the constructor and persisted by the setter.
    ''' </summary>
    Private _TimelineTypeFilter As List(Of String)

    Public Property TimelineTypeFilter As List(Of String) Implements ITimelineViewModel.TimelineTypeFilter
        Get
            Return _TimelineTypeFilter
        End Get
        Set(value As List(Of String))
            ' Saving does not re-query; a new filter takes effect only when QueryTimeline is
            ' called.
            _TimelineTypeFilter = value
            SaveTimelineTypeSelections(value)
        End Set
    End Property

    ''' <summary>
    ''' Search text passed to the timeline provider on the next QueryTimeline call.
    ''' </summary>
    Public Property TimelineLookFor As String Implements ITimelineViewModel.TimelineLookFor

    Public ReadOnly Property TimelineTypes As TimelineTypeList Implements ITimelineViewModel.TimelineTypes
        Get
            Return _TimelineTypes
        End Get
    End Property
    Private _TimelineTypes As TimelineTypeList

#End Region

#Region "Custom Fields"
    Public ReadOnly Property CustomFields As List(Of CustomFieldInfo) Implements ICustomFieldViewModel.CustomFields
        Get
            Return _CustomFields
        End Get
    End Property
#End Region

#Region "Timeline Collection"
    Private Sub _Timeline_Exception(ex As Exception) Handles _Timeline.Exception
        ProviderException(ex)
    End Sub

    ''' <summary>
    ''' Builds a fresh collection from the current ID, filter and search text, discarding the
    ''' previous one.
    ''' </summary>
    Public Sub QueryTimeline() Implements ITimelineViewModel.QueryTimeline
        _Timeline = New NotifyTaskCompletionCollection(
            New ActivityTimelineProvider(_User, _IDNativeType, TimelineTypeFilter, TimelineLookFor)
        )
        Dim dummy = _Timeline.Count
        ' Only ShowSpinner is raised here; the "Timeline" notification follows when loading
        ' finishes in _Timeline_PropertyChanged.
        OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
    End Sub

    ' Given a row from the RelatedItems view, find the related customer (and if XrefType is CL, the related location as well)
    Public Function GetCustomerLocFromLink(row As DataRowView) As Tuple(Of String, String)
        Dim SQL As String
        Dim CustomerLocGUIDs As String = ""

        ' C rows are answered straight from the row, CL rows need a database lookup, and any other
        ' type returns Nothing.
        Select Case CStr(row("XrefType"))
            Case "C"
                ' __TO__ link is to Customer, the __FROM__ guid is the Customer guid
                Return Tuple.Create(DirectCast(row("GUIDLink"), Guid).ToString("B"), "") ' Blank string for GUIDLoc

            Case "CL"
                ' __TO__ link is to CustomerShip, the __FROM__ guid is the CustomerShip guid
                SQL = "SELECT GUIDCustomer,GUIDLocation FROM tbCustomerShip WHERE GUIDLocation=@GUID"

            Case Else
                Return Nothing
        End Select

        ' Only the CL case reaches this point. The GUID is passed as a parameter, and returning
        ' inside the Using blocks still disposes the reader, command and connection.
        Using cn = _User.OpenDBConnectionADODotNet
            Using cmd As New SqlCommand(SQL, cn)
                cmd.Parameters.AddWithValue("@GUID", row("GUIDLink"))
                Using rdr = cmd.ExecuteReader
                    If rdr.Read Then
                        Return Tuple.Create(rdr.GetGuid(0).ToString("B"), rdr.GetGuid(1).ToString("B"))
                    Else
                        ' A location GUID with no matching tbCustomerShip row returns Nothing, the
                        ' same as an unsupported type.
                        Return Nothing
                    End If
                End Using
            End Using
        End Using

    End Function

#End Region

End Class
