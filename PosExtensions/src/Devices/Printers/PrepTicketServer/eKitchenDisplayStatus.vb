Imports LormeTia

Namespace Devices.Printers.PrepTicketServer
''' <summary>
''' The ItemStatusID of an order line as the prep ticket server sorts it: Sent is a line sent in
''' this round (NewItem), Reprints a line sent before and recalled (RecallItem), VoidSent a line
''' removed from the order (RemoveItem).
''' </summary>
Public Enum eKitchenDisplayStatus As Integer
    Sent = Enums.eItemStatusID.NewItem
    Reprints = Enums.eItemStatusID.RecallItem
    VoidSent = Enums.eItemStatusID.RemoveItem
End Enum
End Namespace
