' Holds the grid control's sales order and its current detail line in WithEvents fields, so each
' reassignment moves any Handles-bound event handlers to the new object.
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Agreements
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports ACCTivateApp
Imports DevExpress.XtraEditors.Controls

Namespace ACCTivateApp.ACCTivate
Partial Public Class OrderDetailGridControl
    Inherits UserControlAcct

#Region "Public Events"

#End Region

#Region "Private Properties"
    Private WithEvents m_SalesOrder As SalesOrder
    ''' <summary>
    ''' A separate field from the order, so replacing the current line re-hooks only the line's
    ''' events and leaves the order's events as they are.
    ''' </summary>
    Private WithEvents m_CurrentSalesOrderDetail As SalesOrderDetail
#End Region

End Class
End Namespace
