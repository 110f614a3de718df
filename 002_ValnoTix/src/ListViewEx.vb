' Saves a GridView's column order, widths and current sort into one string and restores them from
' it. Each column becomes key=width, where the key is the column's sort property name or else its
' header text. The column holding the primary sort gets a trailing + for ascending or - for
' descending, and entries are joined with '|'. Restoring looks columns up by key,
' case-insensitively, so entries with unknown keys are skipped.
Imports System.Windows.Controls

''' <summary>
''' A ListView subclass that enhances base behaviors with:
'''   1) XAML property for storing and retrieving the list of columns in Gridview mode and their related properties, namely ColumnLayout
'''   2) Other lesser details
''' </summary>
Public Class ListViewEx
    Inherits ListView

    Property ColumnLayout As String
        Get
            Dim gv As GridView = TryCast(Me.View, GridView)
            If gv Is Nothing Then Return ""

            ' An '=' inside a key is escaped as '\=' so the setter can split on the one unescaped
            ' '='. For example, a column 'Name' of width 120 with an ascending sort yields
            ' 'Name=120+'.
            Return String.Join("|", gv.Columns.Select(Of String)(Function(Column) $"{GetHeaderProperty(Column).Replace("=", "\=")}={Column.Width}{GetSortIndicator(Column)}"))
        End Get
        Set(Value As String)
            Dim gv As GridView = TryCast(Me.View, GridView)
            If gv Is Nothing Then Return

            Dim nameVals() As String = Value.Split("|"c)
            Dim SortKey As String = Nothing
            Dim SortDir As ComponentModel.ListSortDirection = ComponentModel.ListSortDirection.Ascending

            'Adjust order and width of columns
            Dim columnIndices As Dictionary(Of String, Integer) = GetColumnIndices()
            For i As Integer = 0 To nameVals.Count - 1
                ' '|' cannot remain inside an entry after the split, so it briefly stands for an
                ' escaped '='. For example, 'A\=B=80' becomes 'A|B=80', splits into 'A|B' and
                ' '80', and the key is restored to 'A=B'.
                Dim svNoEscapedEquals As String = nameVals(i).Replace("\=", "|")
                Dim nv() As String = svNoEscapedEquals.Split("="c)
                If nv.Count <> 2 Then Continue For
                Dim key As String = nv(0).Replace("|", "=")
                Dim WidthText As String
                ' If several entries carry a sort suffix, the last one read wins.
                If nv(1).EndsWith("+") OrElse nv(1).EndsWith("-") Then
                    SortKey = key
                    SortDir = If(nv(1).Substring(nv(1).Length - 1) = "+", ComponentModel.ListSortDirection.Ascending, ComponentModel.ListSortDirection.Descending)
                    WidthText = nv(1).Substring(0, nv(1).Length - 1)
                Else
                    WidthText = nv(1)
                End If
                Dim ColumnWidth As Double
                If Not Double.TryParse(WidthText, ColumnWidth) Then ColumnWidth = Double.NaN

                ' An entry whose width does not parse, or parses as NaN, changes neither width nor
                ' position.
                If Not Double.IsNaN(ColumnWidth) Then
                    'Set width and then do moves
                    Dim cindex As Integer
                    If columnIndices.TryGetValue(key, cindex) Then
                        gv.Columns(cindex).Width = ColumnWidth
                        ' The entry's position i is the column's target position, and the bound
                        ' check keeps Move inside the collection when the string lists more
                        ' entries than there are columns.
                        If cindex <> i AndAlso i < gv.Columns.Count Then
                            gv.Columns.Move(cindex, i)
                            'Must re-index since the indices hash will be out of sync otherwise
                            columnIndices = GetColumnIndices()
                        End If
                    End If
                End If
            Next

            'Sort
            If Not String.IsNullOrEmpty(SortKey) AndAlso columnIndices.ContainsKey(SortKey) Then
                GridViewSort.ApplySort(Me.Items, SortKey, Me, gv.Columns(columnIndices(SortKey)), SortDir)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Return a hash of the columns keyed by their sort property name or their column name if no sort property exists
    ''' </summary>
    Private Function GetColumnIndices() As Dictionary(Of String, Integer)
        ' Reached only after the setter has confirmed that View is a GridView.
        Dim gv As GridView = CType(Me.View, GridView)
        ' Keys must be unique across columns, since Add throws on a repeated key.
        Dim h As New Dictionary(Of String, Integer)(StringComparer.InvariantCultureIgnoreCase)
        For i As Integer = 0 To gv.Columns.Count - 1
            Dim Column As GridViewColumn = gv.Columns(i)
            Dim prop As String = GridViewSort.GetPropertyName(Column)
            If Not String.IsNullOrEmpty(prop) Then
                h.Add(prop, i)
            Else
                h.Add(Column.Header.ToString, i)
            End If
        Next i

        Return h
    End Function

    Private Function GetHeaderProperty(Column As GridViewColumn) As String
        Dim prop As String = GridViewSort.GetPropertyName(Column)
        If String.IsNullOrEmpty(prop) Then Return Column.Header.ToString
        Return prop
    End Function

    Private Function GetSortIndicator(Column As GridViewColumn) As String
        ' Only the first sort description is reported, and only for a column with a sort property
        ' name, so header-keyed columns never get a suffix.
        If Me.Items.SortDescriptions.Count = 0 Then Return ""
        Dim prop As String = GridViewSort.GetPropertyName(Column)
        If String.IsNullOrEmpty(prop) OrElse Me.Items.SortDescriptions(0).PropertyName <> prop Then Return ""
        Return If(Me.Items.SortDescriptions(0).Direction = ComponentModel.ListSortDirection.Ascending, "+", "-")
    End Function

End Class
