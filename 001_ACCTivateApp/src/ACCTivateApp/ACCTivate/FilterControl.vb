Imports DevExpress.Data.Filtering.Helpers

Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Filter columns for a source that is a plain DataTable rather than a grid.
    ''' </summary>
    Public NotInheritable Class FilterControl
        ''' <summary>
        ''' Adds a filter column for each data column, as DetailGrid.AddFilterColumns does for grid
        ''' columns: Guid columns, and "...Sort" columns whose plain column is there, are left out.
        ''' </summary>
        Public Shared Sub AddFilterColumns(ByVal Columns As DataColumnCollection, ByVal FilterColumns As DevExpress.XtraEditors.Filtering.FilterColumnCollection)
            For Each Column As DataColumn In Columns
                If Column.DataType Is GetType(Guid) Then Continue For
                If Column.ColumnName.EndsWith("Sort") AndAlso Columns.Contains(Strings.Left(Column.ColumnName, Len(Column.ColumnName) - 4)) Then Continue For
                Dim Caption As String = If(Trim(Column.Caption) = "" OrElse Column.Caption = Column.ColumnName, Common.GenerateFriendlyName(Column.ColumnName), Column.Caption)
                FilterColumns.Add(New DevExpress.XtraEditors.Filtering.UnboundFilterColumn(Caption, Column.ColumnName, Column.DataType, Nothing, If(Column.DataType Is GetType(String), FilterColumnClauseClass.String, If(Column.DataType Is GetType(Date), FilterColumnClauseClass.DateTime, FilterColumnClauseClass.Generic))))
            Next
        End Sub
    End Class
End Namespace
