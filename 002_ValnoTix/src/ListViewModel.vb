Imports System.ComponentModel
Imports System.Threading
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Data.SqlClient
Imports System.Windows.Documents
Imports System.Windows.Input
Imports ACCTivateApp

''' <summary>
''' Base for list screens. Rows load into _ListDataPending and are copied to ListData only when
''' loading ends. Filter columns are queried once, before the first data query. A derived class
''' supplies the queries and whether search terms are ranked locally.
''' </summary>
Public MustInherit Class ListViewModel
    Implements INotifyPropertyChanged

#Region "properties"

#Region "querying"
    ''' <summary>
    ''' Main list data object
    ''' Base classes should return a <see cref="NotifyTaskCompletionCollection" /> or a dataview
    ''' </summary>
    ''' <returns></returns>
    Property ListData As IList
    Protected _ListDataPending As NotifyTaskCompletionCollection
    ''' <summary>
    ''' Column names expected to be displayed as separate columns in an un-innovative panel
    ''' </summary>
    ''' <returns></returns>
    Public Overridable ReadOnly Property PanelColumns() As String()

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Private _filterExpression As IAdhocFilter
    Private _filterColumnsQueried As Boolean
    Private _sortAscending As Boolean
    Private _filterString As String

    ''' <summary>
    ''' Declared WithEvents so that assigning a new task also hooks _SavedFilters_PropertyChanged
    ''' through its Handles clause.
    ''' </summary>
    Protected WithEvents _savedFilters As NotifyTaskCompletion(Of List(Of FilterDefinition))
    Protected _filterList As List(Of FilterDefinition)
    Protected _User As ACCTivate.User

    Protected _CTSourceMeta As CancellationTokenSource
    Private _AutoQueryData As Boolean
#End Region

    ''' <summary>
    ''' The auto-query data.  If set to true, then changes to the filter parameters will automatically call the QueryData function.
    ''' When set to true, calls QueryData as well.
    ''' </summary>
    ''' <returns></returns>
    Public Property AutoQueryData() As Boolean
        Get
            Return Me._AutoQueryData

        End Get
        Set(ByVal value As Boolean)
            ' Setting True queries at once, even when the value was already True.
            Me._AutoQueryData = value


            If value = True Then
                Me.QueryData()
            End If

        End Set
    End Property

    ''' <summary>
    ''' This property is not readable initially, it is used to
    ''' set/trigger requerying the filter columns set.
    ''' </summary>
    Public Property FilterColumns() As NotifyTaskCompletion(Of DataTable)
        Get
            Return Me.FilterInfo.FilterColumns
        End Get
        Protected Set(ByVal value As NotifyTaskCompletion(Of DataTable))
            Me.FilterInfo.FilterColumns = value

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("FilterColumns")) 'make data list controls rebind and requery
        End Set
    End Property

    Public Property SortAscending() As Boolean
        Get
            Return _sortAscending
        End Get
        Set(ByVal value As Boolean)
            _sortAscending = value
            ' The query starts before the change notification, so bindings see the new sort while
            ' rows are still loading.
            If Me.AutoQueryData Then
                Me.QueryData()
            End If
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("SortAscending"))
        End Set
    End Property

    ''' <summary>
    ''' Gets the value of the filter parameter selector combobox. If no filter value is selected then returns nothing.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property FilterList As List(Of FilterDefinition)
        Get
            ' The first read returns Nothing and starts the saved-filter load. The list arrives
            ' later through the FilterList change notification.
            If Me._savedFilters Is Nothing Then
                Me.GetSavedFilters()
                Return Nothing
                ' The user is getting the filter value before we got the query results back from the network
                ' Could happen if the viewmodel is instantiated using a non-async initialization function.

            Else
                Return Me._filterList
            End If

        End Get
    End Property

    Public Sub GetSavedFilters()
        Dim q As New Queries(Me._User)
        Me._savedFilters = New NotifyTaskCompletion(Of List(Of FilterDefinition))(q.GetFilters(_ItemType, _User.GUIDAccess.ToString, Nothing))
    End Sub

    Public Property FilterString() As String
        Get
            Return _filterString
        End Get
        Set(ByVal value As String)
            _filterString = value

            ' With local ranking, a search only re-ranks rows already loaded, and no query is
            ' sent.
            If Me.LocalRanking Then
                Me.FilterAndRank()
            Else
                If Me.AutoQueryData Then
                    Me.QueryData()
                End If
            End If

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("FilterString")) 'make data list controls rebind and requery
        End Set
    End Property

    Private _DefaultFilterExpression As String
    ''' <summary>
    ''' The default filter expression according to the list's <see cref="ItemType()"/>.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultFilterExpression() As String
        Get
            ' The lookup runs once. A Nothing result is stored as "" so it is not repeated.
            If _DefaultFilterExpression Is Nothing Then
                Dim obj As New Queries(Me._User)
                _DefaultFilterExpression = obj.GetDefaultFilterExpression(Me._ItemType)
                If _DefaultFilterExpression Is Nothing Then _DefaultFilterExpression = ""
            End If

            Return _DefaultFilterExpression
        End Get
    End Property

    ''' <summary>
    ''' The parsed filter expression that is used to filter the ListData
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FilterExpression() As IAdhocFilter
        Get
            Return _filterExpression
        End Get
        Set(ByVal value As IAdhocFilter)
            ' Nothing is replaced by an empty AdhocFilter, so once this is set the getter does not
            ' return Nothing.
            If value Is Nothing Then
                _filterExpression = New ACCTivate.AdhocFilter
            Else
                _filterExpression = value
            End If
            If Me.AutoQueryData Then
                Me.QueryData()
            End If
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("FilterExpression"))
            ' These two properties are derived from the filter expression, so bindings must
            ' re-read them.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("FriendlyFilterDescription"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ListHasNoRecordsText"))
        End Set
    End Property

    Public ReadOnly Property FriendlyFilterDescription() As String
        Get
            If _filterExpression Is Nothing OrElse FilterColumns Is Nothing Then Return Nothing
            Try
                Dim obj As New ACCTivate.FriendlyExpressionCreator(FilterColumns.Result, _filterExpression.AsString)
                Return If(String.IsNullOrWhiteSpace(obj.Result), Nothing, obj.Result)

            Catch ex As Exception
                ACCTivate.ErrorLog.MsgLog(ex.ToString, ex, "")
                Windows.MessageBox.Show($"There was a problem with the filter expression: {ex.Message}{vbNewLine}{vbNewLine}The filter will be reset.",
                                _User.Application.Configuration.GetApplicationName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Warning)
                ' This goes through the property setter, so it raises change notifications and
                ' requeries when AutoQueryData is on.
                FilterExpression = New ACCTivate.AdhocFilter With {.AsString = DefaultFilterExpression}
                Return Nothing
            End Try
        End Get
    End Property

#End Region

#Region "error handling"

    Private _exception As Exception
    Public ReadOnly Property Exception() As Exception
        Get
            Return Me._exception
        End Get
    End Property

    Public ReadOnly Property IsFaulted() As Boolean
        Get
            Return Exception IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.Exception?.Message
        End Get
    End Property

    Public ReadOnly Property IsLoading() As Boolean
        Get
            ' False when no load has been started yet.
            Return If(_ListDataPending?.IsLoading, False)
        End Get
    End Property


#End Region


    Protected _ItemType As DataPresentationTypes
    Public ReadOnly Property ItemType As DataPresentationTypes
        Get
            Return _ItemType
        End Get
    End Property
    Protected _CanAddNew As Boolean
    ''' <summary>
    ''' can add new items of type _ItemType
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CanAddNew As Boolean
        Get
            Return _CanAddNew
        End Get
    End Property
    ''' <summary>
    ''' type of item in list. This is the singular form that goes after "New" e.g.
    ''' </summary>
    ''' <remarks></remarks>
    Protected _NewItemTypeName As String

    ''' <summary>
    ''' type of item in list. This is the singular form that goes after "New" e.g.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NewItemTypeName As String
        Get
            Return _NewItemTypeName
        End Get
    End Property

    Protected _ItemTypeNamePlural As String

    Public ReadOnly Property ListHasRecords() As Boolean
        Get
            Return ListData IsNot Nothing AndAlso ListData.Count > 0
        End Get
    End Property

    Public ReadOnly Property ListHasNoRecords() As Boolean
        Get
            ' Both this and ListHasRecords are False while ListData is Nothing, so neither state
            ' shows before the first load completes.
            Return ListData IsNot Nothing AndAlso ListData.Count = 0
        End Get
    End Property

    Public ReadOnly Property ListHasNoRecordsText As String
        Get
            If ListData Is Nothing OrElse ListData.Count > 0 Then Return Nothing
            If String.IsNullOrWhiteSpace(FriendlyFilterDescription) Then
                Return "No matching records"
            Else
                Return $"No records matching {FriendlyFilterDescription}"
            End If

        End Get
    End Property

    Public Overridable ReadOnly Property OpenItem() As RoutedCommand

#Region "RE/QUERYING"
    Public Sub Reload()
        QueryData()
    End Sub

    ''' <summary>
    ''' Queries filter columns and data into DB-specific objects; these are then marshalled into the viewmodel before binding
    ''' </summary>
    ''' <remarks></remarks>

    Protected MustOverride Sub DoQueryFilterColumns()
    Protected MustOverride Sub DoQueryData()

    ''' <summary>
    '''  queries ListData
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub QueryData()
        ' A load still in progress is cancelled before it is replaced.
        If _ListDataPending?.IsLoading Then
            _ListDataPending.ItemsProvider.Cancel()
        End If

        ' The flag is set inside QueryFilterColumns, so filter columns are queried only once, on
        ' the first data query.
        _exception = Nothing
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ErrorMessage"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Exception"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsFaulted"))

        If Not _filterColumnsQueried Then QueryFilterColumns()

        Dim LoadingProxy As Boolean = _ListDataPending IsNot Nothing

        ' Handlers come off the old collection before DoQueryData replaces it, so a late event
        ' from the old load cannot overwrite state.
        If LoadingProxy Then
            RemoveHandler _ListDataPending.ItemsProvider.Exception, AddressOf ProviderException
            RemoveHandler _ListDataPending.PropertyChanged, AddressOf ListData_PropertyChanged
        End If

        ' DoQueryData must assign _ListDataPending. The handlers below are attached to whatever it
        ' leaves there.
        DoQueryData()

        AddHandler _ListDataPending.ItemsProvider.Exception, AddressOf ProviderException
        AddHandler _ListDataPending.PropertyChanged, AddressOf ListData_PropertyChanged

        Dim ReturnSize = _ListDataPending.Count

    End Sub

    Private Sub ListData_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Dim LoadingProxy = CType(sender, NotifyTaskCompletionCollection)

        If e.PropertyName = "IsLoading" Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsLoading"))
            ' ListData is swapped only when loading finishes, so the view keeps the previous rows
            ' during a reload.
            If LoadingProxy.IsLoading = False Then
                If Me.LocalRanking Then FilterAndRank() Else ListData = _ListDataPending
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ListData"))
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ListHasRecords"))
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ListHasNoRecords"))
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ListHasNoRecordsText"))
            End If
        End If
    End Sub

    Private Sub ProviderException(ex As Exception)
        ' A single-inner AggregateException is unwrapped so ErrorMessage shows the underlying
        ' message. Multiple inner exceptions are kept as the aggregate.
        If TypeOf ex Is AggregateException AndAlso CType(ex, AggregateException).InnerExceptions.Count = 1 Then
            ' Unwrap single aggregate exceptions
            _exception = ex.InnerException
        Else
            _exception = ex
        End If

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ErrorMessage"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Exception"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsFaulted"))

    End Sub

#End Region
    Protected MustOverride ReadOnly Property LocalRanking As Boolean

    Protected Sub QueryFilterColumns()
        ' Set before querying, so a requery triggered during DoQueryFilterColumns does not
        ' recurse.
        _filterColumnsQueried = True

        ' The previous token source is cancelled and disposed only while its query is still
        ' running.
        If Me.FilterColumns?.IsNotCompleted Then
            Me._CTSourceMeta.Cancel()
            Me._CTSourceMeta.Dispose()
        End If

        Me._CTSourceMeta = New CancellationTokenSource

        ' DoQueryFilterColumns must set FilterColumns. The lines below read it without a Nothing
        ' check.
        DoQueryFilterColumns()

        ' A task that faulted before the handler below is attached would raise no IsFaulted
        ' change, so it is checked here.
        If FilterColumns.IsFaulted Then
            ProviderException(FilterColumns.Exception)
        End If
        AddHandler FilterColumns.PropertyChanged, AddressOf FilterColumns_PropertyChanged
    End Sub

    Private Sub FilterColumns_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        If e.PropertyName = "IsFaulted" Then ProviderException(FilterColumns.Exception)
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(User As ACCTivateAppInterfaces.IUser, SortAscendingByDefault As Boolean)
        _User = User
        _sortAscending = SortAscendingByDefault
        _filterExpression = New ACCTivate.AdhocFilter
        ' FilterColumns reads and writes through FilterInfo, so it must exist before any query.
        _FilterInfo = New FilterInfo
    End Sub

    Private Sub FilterAndRank()
        ' An empty search clears rankings and highlights, and shows every loaded row unfiltered.
        If String.IsNullOrWhiteSpace(_filterString) Then

            For Each Item As ACCTivate.DataPresentation.ListItem In _ListDataPending
                Item.Ranking = 0
                Item.Matches = Nothing
            Next
            ListData = _ListDataPending
        Else
            Dim SearchTerms As New ACCTivate.SearchTerms(_filterString)

            For Each Item As ACCTivate.DataPresentation.ListItem In _ListDataPending
                Item.Ranking = SearchTerms.MatchScore(Item.FilterColumnValues.Select(Function(v) New ACCTivate.SearchText(v.Value, False)).ToList)

                Item.Matches = ACCTivate.DataPresentation.Queries.GetMatches(SearchTerms, Item.FilterColumnValues)

            Next

            ' Rows scoring zero are dropped. The rest are ordered best match first.
            ListData = (From Item As ACCTivate.DataPresentation.ListItem In _ListDataPending Where Item.Ranking > 0 Order By Item.Ranking Descending).ToList
        End If
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ListData"))
    End Sub

    ''' <summary>
    ''' This is a pretty hacky way to tell if the exception is a user-resolvable one or not. Ideally we would look at the exception class or HRESULT to tell.
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <returns></returns>
    ''' <remarks>Right now we let it fail if the query window is too small. In these cases, however, we could convert it to a 'number exceeds field size' validation error instead? Or maybe that's too much long-term work for a a minor hack. Maybe just don't let them do a huge number in a 'number' field in the first place.</remarks>
    Public Shared Function IsRealSqlException(ex As Exception) As Boolean
        If TypeOf ex.InnerException Is SqlException Then
            Dim SqlEx = CType(ex.InnerException, SqlException)
            ' Only the direct InnerException is examined. An SqlException passed as ex itself, or
            ' nested deeper, counts as real.
            If (SqlEx.Number = 0 AndAlso SqlEx.State = 0 AndAlso SqlEx.Class = 11) _
                OrElse (SqlEx.Number = 3980 AndAlso SqlEx.Class = 16) Then
                ' Examples of fake exceptions due to being too fast for window width
                ' typical: .Number = 0 AndAlso .State = 0 AndAlso .Class = 11 
                ' e.g. String or binary data would be truncated.  SqlException: Level 11, State 0, Procedure IS, Line 12
                ' Examples of fake exceptions from SQL Class 16
                ' .Number = 3980 AndAlso .Class = 16
                ' e.g. Arithmetic Overflow.  SqlException: Level 16, State 1, Procedure IS, Line 11
                Return False
            End If
        End If

        Return True
    End Function




    ''' <summary>
    ''' Used when setting the TextBlock.Text property bound to a List Property e.g. Item.FStastus where Item is the ListItem that holds the data and FStatus is a property of type String.
    ''' </summary>
    ''' <param name="Inlines">The List(Of Inline) in the view which are the elements of the text block i.e. TextBlock.Inlines</param>
    ''' <param name="Text">The text for the row from ListItem.FilterColumnValues after the FStatus key </param>
    ''' <param name="Matches">The list of TextRegions(StartPosition, EndPosition) to highlight</param>
    ''' <remarks></remarks>
    Public Shared Sub HighlightMatches(Inlines As ICollection(Of Inline), Text As String, Matches As List(Of ACCTivate.TextRegion), HighlightBrush As Windows.Media.Brush)

        ' Matches must be ordered by StartPosition and must not overlap. EndPosition is inclusive.
        Dim Index As Integer = 0

        For Each TextRegion In Matches
            If Index <> TextRegion.StartPosition Then Inlines.Add(New Run(Text.Substring(Index, TextRegion.StartPosition - Index)))
            ' For example, Text "Widget" with a region 2 to 4 produces "Wi", then "dge"
            ' highlighted, then "t". Index becomes 5, leaving 6 - 5 = 1 character.
            Dim Highlighted As New Run(Text.Substring(TextRegion.StartPosition, TextRegion.EndPosition - TextRegion.StartPosition + 1)) With {.Background = HighlightBrush, .Foreground = Windows.Media.Brushes.Black}
            Inlines.Add(Highlighted)
            Index = TextRegion.EndPosition + 1
        Next

        If Index <> Text.Length Then Inlines.Add(New Run(Text.Substring(Index, Text.Length - Index)))

    End Sub

    Private Sub _SavedFilters_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _savedFilters.PropertyChanged
        If e.PropertyName = "Result" Then
            ' The list is rebuilt from scratch on every Result change, so the two fixed entries
            ' are never duplicated.
            _filterList = New List(Of FilterDefinition)
            Me._filterList.AddRange(Me._savedFilters.Result)
            With _filterList
                ' Saved filters come first. "All" and "Custom Filter…" are always appended last,
                ' and both have an empty expression.
                .Add(New FilterDefinition(Guid.Empty, "All " & Me._ItemTypeNamePlural, "", 0))
                .Add(New FilterDefinition(FilterDefinition.CustomFilterGUID, "Custom Filter…", "", FilterAttributes.IsSystem))
            End With
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("FilterList"))
        End If
    End Sub

    Private _FilterInfo As FilterInfo
    ''' <summary>
    ''' Completely separate, pluggable object that holds the filter information
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property FilterInfo As FilterInfo
        Get
            Return _FilterInfo
        End Get
    End Property
End Class
