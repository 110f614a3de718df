' Control whose constructor registers the custom DevExpress skin assembly with the default skin
' manager, making that skin available.
Namespace ACCTivateApp.ACCTivate
  Public Class SkinManager
    Inherits System.Windows.Forms.Control

    Public Sub New()
      DevExpress.Skins.SkinManager.Default.RegisterAssembly(GetType(DevExpress.UserSkins.Acctivate).Assembly)
    End Sub
  End Class
End Namespace
