Imports LormeTia

''' <summary>
''' The ItemStatusID of an order line as the call center prep ticket reads it: eNone a line of the
''' current round (NewItem), eReadyServe a line already sent (RecallItem), and eCancel and
''' eCancelled a removed line (RemoveItem), which the removed-items run and the normal run each
''' look for under their own name.
''' </summary>
Public Enum TicketsItemStatus As Integer
    eNone = Enums.eItemStatusID.NewItem
    eReadyServe = Enums.eItemStatusID.RecallItem
    eCancel = Enums.eItemStatusID.RemoveItem
    eCancelled = Enums.eItemStatusID.RemoveItem
End Enum
