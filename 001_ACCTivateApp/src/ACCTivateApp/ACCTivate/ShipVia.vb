' Declares ShipVia as a public class that has no members.
Option Strict Off
Option Explicit On
Namespace ACCTivateApp.ACCTivate
Public Class ShipVia

End Class
End Namespace
