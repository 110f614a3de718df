' Tab page whose background uses the application's control color.
Namespace ACCTivateApp.ACCTivate
Public Class TabPageAcct
  Inherits System.Windows.Forms.TabPage

  Public Sub New()
    MyBase.New()
    BackColor = AcctivateColors.Control
  End Sub

End Class
End Namespace
