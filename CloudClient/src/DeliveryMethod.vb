''' <summary>
''' How an order is fulfilled, with fixed values: pickup 0, delivery 1.
''' </summary>
Public Enum DeliveryMethod
    InStorePickup = 0
    Delivery = 1
End Enum
