' Declares an empty view model class with no members or behavior.
Namespace ViewModels.Inventory
Public Class InventoryNewItemPageViewModel
End Class
End Namespace
