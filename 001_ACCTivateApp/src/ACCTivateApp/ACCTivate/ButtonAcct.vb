Namespace ACCTivateApp.ACCTivate
  ''' <summary>
  ''' Button with the shared flat look and control color.
  ''' </summary>
  Public Class ButtonAcct
    Inherits System.Windows.Forms.Button

    Public Sub New()
      MyBase.New()
      FlatStyle = FlatStyle.Flat
      FlatAppearance.BorderColor = AcctivateColors.TextBoxBorder
      BackColor = AcctivateColors.Control
    End Sub

  End Class
End Namespace
