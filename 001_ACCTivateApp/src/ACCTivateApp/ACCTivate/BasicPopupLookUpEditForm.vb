Imports DevExpress.XtraEditors.Popup
Imports DevExpress.XtraEditors

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Localizes the popup form for this component to make sure the close popup button is not visible
''' </summary>
Public Class BasicPopupLookUpEditForm
    Inherits DevExpress.XtraEditors.Popup.PopupLookUpEditForm
    Public Sub New(ByVal Owner As DevExpress.XtraEditors.LookUpEdit)
        MyBase.New(Owner)
        ' Set after the base constructor so the popup shows no close button.
        fCloseButtonStyle = BlobCloseButtonStyle.None
    End Sub
End Class
End Namespace
