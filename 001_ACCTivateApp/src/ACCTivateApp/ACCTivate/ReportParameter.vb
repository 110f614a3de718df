Namespace ACCTivateApp.ACCTivate
''' <summary>
''' A row of tbReportParameters, the criteria a report asks for (ReportSettings.ReportParameters).
''' </summary>
Public Class ReportParameter

    ''' <summary>
    ''' The columns of tbReportParameters that are read by name.
    ''' </summary>
    Public NotInheritable Class ReportParameterColumns
        Public Const Name As String = "Name"
    End Class

End Class
End Namespace
