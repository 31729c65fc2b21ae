' Declares three Integer values inside ViewModels.BarcodeScannerPage, numbered 0 through 2, with
' InventoryCount first.
Namespace ViewModels.BarcodeScannerPage
Public Enum BarcodeRequestType
    InventoryCount
    InventoryReceive
    InventoryShrinkage
End Enum
End Namespace
