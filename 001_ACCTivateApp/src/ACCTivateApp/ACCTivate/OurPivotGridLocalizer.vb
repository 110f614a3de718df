Namespace ACCTivateApp.ACCTivate
''' <summary>
''' The pivot grid texts of the summary view; every id uses the base text.
''' </summary>
Public Class OurPivotGridLocalizer
    Inherits DevExpress.XtraPivotGrid.Localization.PivotGridLocalizer
End Class
End Namespace
