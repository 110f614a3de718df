Namespace ACCTivateApp.ACCTivate.DataPresentation
''' <summary>
'''  This class represents a record of the datasource, possibly with standard columns.  These are designed to be used with a DataGridview control.
''' </summary>
''' <remarks>
''' </remarks>
Public Class ListItem
    ''' <summary>
    ''' A key that identifies the item; it may be composite or a simple key
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Property ItemKey As Object
    ''' <summary>
    ''' UpperLeft (primary) column of the DataGridView
    ''' </summary>
    ''' <remarks>
    ''' This is intended to contain the name or some other item with similar functionality; however,
    ''' it is possible that anything could be assigned to this column; in which case, what is displayed is
    ''' always the value of the Primary Column as the ToString() result
    ''' </remarks>
    Public Property UpperLeft As Object
    ''' <summary>
    ''' UpperRight (Secondary) Column of the DataGridView
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Property UpperRight As Object
    ''' <summary>
    ''' LowerLeft(Third) Column of the DataGridView
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Property LowerLeft As Object
    ''' <summary>
    ''' LowerRight(Fourth) Column of the DataGridView
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Property LowerRight As Object
    ''' <summary>
    ''' A collection containing a column search token and it's match
    ''' The Item is the Column Name
    ''' The Key is a search token which resulted in this list item
    ''' The Value is keyword surrounded by its context
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Property Matches As Dictionary(Of String, Tuple(Of String, List(Of TextRegion)))
    ''' <summary>
    ''' The values of all the Search Columns have been collected and cached here.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Property FilterColumnValues As List(Of KeyValuePair(Of String, String))
    ''' <summary>
    ''' The computed ranking for this item.  This value determines the order in which the list will appear
    ''' </summary>
    ''' <remarks>
    ''' Rankings default to zero
    ''' </remarks>
    Public Property Ranking As Long
    ''' <summary>
    ''' Null columns are written as empty text by String.Format, so this works on a partly filled
    ''' item; the text has no space before LowerLeft.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("ItemKey = {0}, UpperLeft = {1}, UpperRight = {2},LowerLeft = {3}, LowerRight = {4}, Ranking = {5}", _
                             ItemKey, UpperLeft, UpperRight, LowerLeft, LowerRight, Ranking)
    End Function
End Class

''' <summary>
''' A collection of defintions of the columns returned
''' </summary>
''' <remarks></remarks>
Public Class UnionTypeDefinition
    ''' <summary>
    ''' These are public fields, not properties, so Windows Forms data binding does not see them the
    ''' way it sees the ListItem columns.
    ''' </summary>
    Public TypeKey As String
    Public TypeDescription As String
    Public TableDefinition As String
    ''' <summary>
    ''' The key is the name of the column
    ''' The Value is a database reference to the point of origin
    ''' </summary>
    ''' <remarks></remarks>
    Public ColumnDefinitions As Dictionary(Of String, String)
    Public SearchColumns As List(Of String)
    ''' <summary>
    ''' The caller's dictionary and list are stored by reference, not copied, so later changes the
    ''' caller makes to them show up here too. Null arguments are accepted as given.
    ''' </summary>
    Public Sub New(TypeKey As String, TypeDescription As String, TableDefinition As String, ColumnDefinitions As Dictionary(Of String, String), SearchColumns As List(Of String))
        Me.TypeKey = TypeKey
        Me.TypeDescription = TypeDescription
        Me.TableDefinition = TableDefinition
        Me.ColumnDefinitions = ColumnDefinitions
        Me.SearchColumns = SearchColumns
    End Sub
End Class
End Namespace
