' Declares Carrier and CarrierService, two classes with no members.
Namespace ACCTivateApp.ACCTivate
Public Class Carrier

End Class

Public Class CarrierService
End Class
End Namespace
