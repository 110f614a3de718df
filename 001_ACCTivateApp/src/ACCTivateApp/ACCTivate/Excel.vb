Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Sends a grid's rows to the spreadsheet program: they are written to FileName (a new
    ''' temporary file when blank), which is then opened with the program the system has for it.
    ''' The export takes no options here.
    ''' </summary>
    Public NotInheritable Class Excel
        Public Shared Sub OpenExcel(ByVal View As DevExpress.XtraGrid.Views.Base.ColumnView, ByVal FileName As String, ByVal Options As Object)
            If FileName = "" Then FileName = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".xlsx")
            View.ExportToXlsx(FileName)
            Process.Start(FileName)
        End Sub

        ''' <summary> A plain grid is written as tab-separated text, its visible columns only. </summary>
        Public Shared Sub OpenExcel(ByVal Grid As DataGridView, ByVal FileName As String, ByVal Options As Object)
            If FileName = "" Then FileName = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".xls")
            Dim Columns = Grid.Columns.Cast(Of DataGridViewColumn).Where(Function(C) C.Visible).OrderBy(Function(C) C.DisplayIndex).ToList()
            Dim Lines As New List(Of String) From {String.Join(vbTab, Columns.Select(Function(C) C.HeaderText))}
            For Each Row As DataGridViewRow In Grid.Rows
                If Not Row.IsNewRow Then Lines.Add(String.Join(vbTab, Columns.Select(Function(C) Row.Cells(C.Index).FormattedValue & "")))
            Next
            IO.File.WriteAllLines(FileName, Lines)
            Process.Start(FileName)
        End Sub
    End Class
End Namespace
