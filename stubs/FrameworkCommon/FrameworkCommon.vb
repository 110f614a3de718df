' Stand-in for the outside Framework.Common library: only the licensed-product and image-key names
' that InvVoid.vb passes on. The licence itself is checked by the program (User.OpenSession).
Namespace Framework.Common.Base.License
    Public Enum LicensedProducts
        Inventory
    End Enum
End Namespace

Namespace Framework.Common
    Public Enum ImageKey
        Find16
        Void16
        Refresh16
    End Enum
End Namespace
