Namespace ACCTivateApp.ACCTivate
Partial Public Class Inventory

    ''' <summary>
    ''' The values of tbProduct.MaintainInventoryType, in the order the product lists show them
    ''' (Non-inventoried, Inventoried, Drop Ship only, Special order only, Labor, Other charge,
    ''' Shipping). Picking reads 1 as inventoried, purchase receipts take 1 and 3, and the charge
    ''' types start at 100 (102 is shipping, the freight line).
    ''' </summary>
    Public Enum ItemType
        itNonInventoried = 0
        itInventoried = 1
        itBulk = 1
        itLot = 1
        itDropShipOnly = 2
        itSpecialOrderOnly = 3
        itSpecialOrder = 3
        itLabor = 100
        itOtherCharges = 101
        itShipping = 102
    End Enum

    ''' <summary>
    ''' A product in a warehouse, with a lot or serial (Guid.Empty for none). It compares by
    ''' value, so it serves as a dictionary key.
    ''' </summary>
    Public Structure ProductWarehouse
        Public GUIDProduct As Guid
        Public GUIDWarehouse As Guid
        Public GUIDINVLotSerial As Guid
    End Structure

End Class

''' <summary>
''' The MaintainInventoryType values that inventory receipts accept.
''' </summary>
Public Enum TrackInventory
    ByQuantity = Inventory.ItemType.itInventoried
    SpecialOrder = Inventory.ItemType.itSpecialOrderOnly
End Enum

''' <summary>
''' The MaintainInventoryType values of assemblies that work orders plan.
''' </summary>
Public Enum InventoryControlTypes
    NonStock = Inventory.ItemType.itNonInventoried
    AssemblyBoM = Inventory.ItemType.itInventoried
End Enum
End Namespace
