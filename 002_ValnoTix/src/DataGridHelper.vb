Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Attached properties that make a detail screen's grid open its rows: on a double click on a
''' clickable grid, ClickCommand runs with the value of the selected row's GUIDColumn.
''' </summary>
Public NotInheritable Class DataGridHelper
    ''' <summary>
    ''' IsClickable defaults to False. WPF calls IsClickableChanged whenever the value changes, and
    ''' that callback is what attaches or detaches the double-click handler.
    ''' </summary>
    Public Shared ReadOnly IsClickableProperty As DependencyProperty = DependencyProperty.RegisterAttached("IsClickable", GetType(Boolean), GetType(DataGridHelper),
        New PropertyMetadata(False, AddressOf IsClickableChanged))
    ''' <summary>
    ''' ClickCommand and GUIDColumn have no metadata, so both default to Nothing and changing them
    ''' triggers nothing. They are read only when a double click arrives.
    ''' </summary>
    Public Shared ReadOnly ClickCommandProperty As DependencyProperty = DependencyProperty.RegisterAttached("ClickCommand", GetType(ICommand), GetType(DataGridHelper))
    Public Shared ReadOnly GUIDColumnProperty As DependencyProperty = DependencyProperty.RegisterAttached("GUIDColumn", GetType(String), GetType(DataGridHelper))

    ''' <summary>
    ''' These Get/Set pairs follow the attached-property accessor pattern that XAML needs. Because
    ''' they take a DataGrid, the properties are meant to be attached to grids.
    ''' </summary>
    Public Shared Function GetIsClickable(Grid As DataGrid) As Boolean
        Return CBool(Grid.GetValue(IsClickableProperty))
    End Function
    Public Shared Sub SetIsClickable(Grid As DataGrid, Value As Boolean)
        Grid.SetValue(IsClickableProperty, Value)
    End Sub
    Public Shared Function GetClickCommand(Grid As DataGrid) As ICommand
        Return DirectCast(Grid.GetValue(ClickCommandProperty), ICommand)
    End Function
    Public Shared Sub SetClickCommand(Grid As DataGrid, Value As ICommand)
        Grid.SetValue(ClickCommandProperty, Value)
    End Sub
    Public Shared Function GetGUIDColumn(Grid As DataGrid) As String
        Return CStr(Grid.GetValue(GUIDColumnProperty))
    End Function
    Public Shared Sub SetGUIDColumn(Grid As DataGrid, Value As String)
        Grid.SetValue(GUIDColumnProperty, Value)
    End Sub

    ''' <summary>
    ''' DirectCast assumes the property was set on a DataGrid; on any other element it throws
    ''' InvalidCastException.
    ''' </summary>
    Private Shared Sub IsClickableChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim Grid = DirectCast(d, DataGrid)
        ' The handler is removed first, so False leaves none attached and True never leaves two.
        ' Two attached handlers would run the command twice per double click. RemoveHandler does
        ' nothing if no handler is attached.
        RemoveHandler Grid.MouseDoubleClick, AddressOf Grid_MouseDoubleClick
        If CBool(e.NewValue) Then AddHandler Grid.MouseDoubleClick, AddressOf Grid_MouseDoubleClick
    End Sub

    Private Shared Sub Grid_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim Grid = DirectCast(sender, DataGrid)
        ' Only DataRowView items are handled, which is what a grid bound to a DataTable or
        ' DataView yields. Any other item type ends up with Row as Nothing.
        Dim Row = TryCast(Grid.SelectedItem, DataRowView)
        Dim Command = GetClickCommand(Grid)
        ' The click is ignored when nothing is selected, when no command is set, or when
        ' GUIDColumn names no column of the row's table.
        If Row Is Nothing OrElse Command Is Nothing OrElse Not Row.Row.Table.Columns.Contains(GetGUIDColumn(Grid)) Then Return
        ' Value is the raw cell content, which is DBNull.Value when the column is null in that
        ' row.
        Dim Value = Row(GetGUIDColumn(Grid))
        ' A RoutedCommand is executed with the grid as its target, so routing starts at the grid
        ' and bubbles up to a CommandBinding. Calling it through ICommand.Execute would start from
        ' the keyboard-focused element instead.
        If TypeOf Command Is RoutedCommand Then
            DirectCast(Command, RoutedCommand).Execute(Value, Grid)
        Else
            ' Any other ICommand receives the column value as its parameter.
            Command.Execute(Value)
        End If
    End Sub
End Class

''' <summary>
''' A True to hand to Boolean properties from markup ({x:Static TrueValueList.TrueValue}).
''' </summary>
Public NotInheritable Class TrueValueList
    ''' <summary>
    ''' x:Static can read a Shared field, which gives markup a typed Boolean True instead of the
    ''' string "True".
    ''' </summary>
    Public Shared ReadOnly TrueValue As Boolean = True
End Class
