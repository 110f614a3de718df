' User control base whose background defaults to the application's control color.
Namespace ACCTivateApp.ACCTivate
  Public Class UserControlAcct
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
      BackColor = AcctivateColors.Control

    End Sub
  End Class
End Namespace
