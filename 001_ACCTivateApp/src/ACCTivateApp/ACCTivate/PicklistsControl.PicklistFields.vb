' Holds the picklist document, its lots table, order, detail and detail lot as event-bound fields
' shared across this partial control.
Namespace ACCTivateApp.ACCTivate
Partial Public Class PicklistsControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new object moves any Handles-bound handlers
    ''' to that object.
    ''' </summary>
    Private WithEvents m_Picklist As ACCTivate.Documents.Picklist
    Private WithEvents m_PicklistLots As DataTable
    Private WithEvents m_PicklistOrder As ACCTivate.Documents.PicklistOrder
    Private WithEvents m_PicklistDetail As ACCTivate.Documents.PicklistDetail
    Private WithEvents m_PicklistDetailLot As ACCTivate.Documents.PicklistDetailLot

End Class
End Namespace
