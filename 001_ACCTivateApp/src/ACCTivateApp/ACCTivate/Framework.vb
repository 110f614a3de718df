Namespace ACCTivateApp.ACCTivate.Framework

    ''' <summary>
    ''' The values of tbProduct.MaintainInventoryType that the product import offers, in the order
    ''' of its list: Non-inventoried, Inventoried, Drop Ship only, Special Order only, Labor, Other
    ''' charge, Shipping.
    ''' </summary>
    Public Enum ItemType
        Special = 0
        Inventory = 1
        DropShipNoInventory = 2
        SpecialNoInventory = 3
        Labor = 100
        Charge = 101
        Ship = 102
    End Enum

    ''' <summary>
    ''' The licence options that the product import checks by name.
    ''' </summary>
    Public Class AcctivateLicenseID
        Public Const DropShip As ACCTivateAppInterfaces.LicenseOption = ACCTivateAppInterfaces.LicenseOption.DropShipTracking
    End Class

End Namespace
