Namespace ACCTivateApp.ACCTivate
  ''' <summary>
  ''' Check box with the shared flat look and control color.
  ''' </summary>
  Public Class CheckBoxAcct
    Inherits System.Windows.Forms.CheckBox

    Public Sub New()
      MyBase.New()
      FlatStyle = FlatStyle.Flat
      BackColor = AcctivateColors.Control
    End Sub

  End Class
End Namespace
