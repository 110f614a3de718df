' Presents an item source as a read-only IList for binding, with the count and items fetched
' asynchronously through an IItemsProviderAsync and delivered through its events. The first read
' of Count triggers a count fetch and the load of page 0. Indexing maps the index to a page,
' requests that page if it is absent and returns Nothing until the page arrives. Pages are kept in
' a dictionary keyed by page index, holding a Nothing placeholder while loading, together with a
' last-touch time used to evict pages idle longer than PageTimeout. _outstandingPages and
' _countLoaded drive IsLoading, and each load result is announced through PropertyChanged and
' CollectionChanged.
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Threading
Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class NotifyTaskCompletionCollection
    Implements IList, INotifyPropertyChanged, INotifyCollectionChanged

    Private ReadOnly _isPaged As Boolean
    Public ReadOnly Property ItemsProvider As IItemsProviderAsync
    Public ReadOnly Property PageSize As Integer = 1000
    Public ReadOnly Property PageTimeout As Integer = 60000
    Private _count As Integer = -1
    Private _countLoaded As Boolean
    Private _outstandingPages As Integer
    Private ReadOnly _pages As New Dictionary(Of Integer, IList)()
    Private ReadOnly _pageTouchTimes As New Dictionary(Of Integer, DateTime)()

    Sub New(itemsProvider As IItemsProviderAsync, pageSize As Integer, pageTimeout As Integer)
        ' A page size of zero or less turns paging off. All items then form one page 0, and the
        ' timeout becomes Integer.MaxValue so no page is evicted by age.
        _isPaged = pageSize > 0

        _ItemsProvider = itemsProvider
        _PageSize = pageSize
        _PageTimeout = If(_isPaged, pageTimeout, Integer.MaxValue)
        AddHandler itemsProvider.CountLoaded, AddressOf CountLoaded
        AddHandler itemsProvider.RangeLoaded, AddressOf RangeLoaded
        AddHandler itemsProvider.RangeLoadFailed, AddressOf RangeLoadFailed
        AddHandler itemsProvider.Exception, AddressOf ItemProviderException
    End Sub
    Sub New(itemsProvider As IItemsProviderAsync, pageSize As Integer)
        Call Me.New(itemsProvider, pageSize, 60000)
    End Sub
    Sub New(itemsProvider As IItemsProviderAsync)
        Call Me.New(itemsProvider, 1000, 60000)
    End Sub

    Public Property Count As Integer Implements ICollection.Count
        Get
            ' A value of -1 means the count was never requested. LoadCount sets it to 0 straight
            ' away, so this block runs only on the first read, before the provider reports the
            ' real count.
            If (_count = -1) Then
                ' The counter is raised here rather than in RequestPage, which is passed False, so
                ' that the pending load of page 0 counts towards IsLoading.
                Interlocked.Increment(_outstandingPages)
                LoadCount()
                RequestPage(0, False)     ' Kick of load of the first page, since if there is only one page we may never get a look in.
                'But we only want to do this once
            End If
            Return _count
        End Get
        Protected Set(value As Integer)
            _count = value
        End Set
    End Property

    Private Sub CountLoaded(Count As Integer)
        Me.Count = Count
        _countLoaded = True

        ' A Reset makes bound views re-read the whole list with the new count.
        RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsLoading"))
    End Sub

    Default Public Property Item(index As Integer) As Object Implements IList.Item
        Get
            Dim pageIndex, pageOffset As Integer
            If _isPaged Then
                ' Example with PageSize 1000: index 2500 gives page 2, offset 500.
                pageIndex = index \ PageSize           'Integer divisions, discarding remainder
                pageOffset = index Mod PageSize
            Else
                pageIndex = 0
                pageOffset = index
            End If

            RequestPage(pageIndex, True)
            CleanUpPages()
            ' Nothing is returned both for a missing key and for the placeholder of a page that is
            ' still loading; a view later receives the real item through the Replace events raised
            ' by RangeLoaded.
            If Not _pages.ContainsKey(pageIndex) OrElse _pages(pageIndex) Is Nothing Then
                Return Nothing
            Else
                Return _pages(pageIndex)(pageOffset)
            End If

        End Get
        Set(value As Object)
            Throw New NotSupportedException()
        End Set
    End Property

    Public Function Add(value As Object) As Integer Implements IList.Add
        Throw New NotSupportedException()
    End Function

    Public Function Contains(value As Object) As Boolean Implements IList.Contains
        ' Contains and IndexOf report not found without looking at the loaded pages.
        Return False
    End Function

    Private Sub ClearIt() Implements IList.Clear
        Throw New NotSupportedException()
    End Sub

    Public Function IndexOf(value As Object) As Integer Implements IList.IndexOf
        Return -1
    End Function

    Public Sub Insert(index As Integer, value As Object) Implements IList.Insert
        Throw New NotSupportedException()
    End Sub

    Public Sub Remove(value As Object) Implements IList.Remove
        Throw New NotSupportedException()
    End Sub

    Public Sub RemoveAt(index As Integer) Implements IList.RemoveAt
        Throw New NotSupportedException()
    End Sub

    Public Sub CopyTo(array As Array, index As Integer) Implements ICollection.CopyTo
        Throw New NotSupportedException()
    End Sub

    Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements IList.IsReadOnly
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsLoading As Boolean
        Get
            ' IsLoading stays true until the count has arrived and every counted page request has
            ' either completed or failed.
            Return Not _countLoaded OrElse _outstandingPages > 0
        End Get
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

    Public Event Exception As ExceptionEventHandler

    Private Sub ItemProviderException(ex As Exception)
        RaiseEvent Exception(ex)
    End Sub
    Private Sub RangeLoadFailed(index As Integer)
        ' The provider reports the start index of the failed range, so it is mapped back to a page
        ' in the same way as in RangeLoaded. Removing the placeholder lets the next access request
        ' that page again.
        Interlocked.Decrement(_outstandingPages)

        Dim pageIndex As Integer
        If _isPaged Then
            pageIndex = index \ PageSize
        Else
            pageIndex = 0
        End If
        Debug.Print("Canceling load of page {0}", pageIndex)
        CleanUpPage(pageIndex)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsLoading"))
    End Sub

    Public Sub CleanUpPages()
        Dim keys As New List(Of Integer)(_pageTouchTimes.Keys)
        Dim now As DateTime = DateTime.Now
        For Each key As Integer In keys
            'never clean up page 0
            If key = 0 Then Continue For
            If (now - _pageTouchTimes(key)).TotalMilliseconds > PageTimeout Then
                CleanUpPage(key)
            End If
        Next
    End Sub

    Private Sub CleanUpPage(pageIndex As Integer)
        _pages.Remove(pageIndex)
        _pageTouchTimes.Remove(pageIndex)
        Trace.WriteLine("Removed Page: " & pageIndex)
    End Sub

    Protected Overridable Sub PopulatePage(pageIndex As Integer, page As IList)
        Trace.WriteLine("Page populated: " & pageIndex)
        ' A page that was evicted while loading is not added back, so late results for it are
        ' discarded.
        If _pages.ContainsKey(pageIndex) Then _pages(pageIndex) = page
    End Sub

    Protected Overridable Sub RequestPage(pageIndex As Integer, IncrementOutstanding As Boolean)
        ' The placeholder and touch time are recorded before LoadPage so that repeated reads of
        ' the same page while it loads do not fetch it again.
        If Not _pages.ContainsKey(pageIndex) Then
            _pages.Add(pageIndex, Nothing)
            _pageTouchTimes.Add(pageIndex, DateTime.Now)
            Trace.WriteLine("Added page: " & pageIndex)
            LoadPage(pageIndex, IncrementOutstanding)
        Else
            _pageTouchTimes(pageIndex) = DateTime.Now
        End If
    End Sub

    Protected Overridable Sub LoadCount()
        Count = 0
        FetchCount()
    End Sub
    Protected Overridable Sub LoadPage(pageIndex As Integer, IncrementOutstanding As Boolean)
        FetchPage(pageIndex, IncrementOutstanding)
    End Sub

    Private Sub RangeLoaded(index As Integer, Range As IList)
        PopulatePage(If(_isPaged, index \ PageSize, 0), Range)
        Interlocked.Decrement(_outstandingPages)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsLoading"))
        ' index is the absolute item index where the range starts, so item i is announced at index
        ' + i. For example, page 2 with PageSize 1000 fires Replace at 2000, 2001 and so on. These
        ' events are only sent once a positive count exists.
        If _count > 0 Then
            For i As Integer = 0 To Range.Count - 1
                Dim e As New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Replace, Range(i), Range(i), index + i)
                RaiseEvent CollectionChanged(Me, e)
            Next
        End If
    End Sub

    Protected Sub FetchPage(pageIndex As Integer, IncrementOutstanding As Boolean)
        If IncrementOutstanding Then Interlocked.Increment(_outstandingPages)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsLoading"))
        ' Asks for PageSize items starting at the first item index of the page; with paging off
        ' this is always page 0 with a size of zero or less, and the provider decides how to
        ' handle that.
        ItemsProvider.BeginFetchRange(pageIndex * PageSize, PageSize)
    End Sub

    Protected Sub FetchCount()
        _countLoaded = False
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsLoading"))
        ItemsProvider.BeginFetchCount()
    End Sub

    Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Enumeration goes through the indexer, so it triggers page loads and yields Nothing for
        ' items that are not yet loaded.
        For i As Integer = 0 To Count - 1
            Yield Me(i)
        Next
    End Function

    Public Delegate Sub ExceptionEventHandler(ex As Exception)

End Class
