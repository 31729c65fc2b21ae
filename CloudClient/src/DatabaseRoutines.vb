''' <summary>
''' Holds only an enumeration of the kinds of cloud service requests: card activation, verification,
''' transactions and voids, menu and settings downloads, call center data, delivery, SMS and reward
''' card checks.
''' </summary>
Public Module DatabaseRoutines
    ''' <summary>
    ''' Members have implicit values counting up from 0 in declaration order, so inserting a member
    ''' shifts every later value.
    ''' </summary>
    Public Enum CloudServiceTransactionType
        Login
        ActivateGiftCard
        ActivateLoyaltyCard
        VerifyLoyaltyCard
        DeactivateCard
        VerifyCard
        GiftTransaction
        LoyaltyTransaction
        VoidGiftTransaction
        VoidLoyaltyTransaction
        MenuItems
        MenuItemImages
        MenuCategories
        ModifierGroups
        Modifiers
        ModifierLevels
        MenuModifierAssignment
        SalesTax
        Nutrition
        StoreSettings
        EnterpriseRegularMenu
        CallCenterPostOrders
        CallCenterSyncData
        UpdateGiftCardTransactionOrderId
        PrintStatus
        Delivery
        SendSms
        RewardsCardStatus
        LoyaltyCardIsValid
    End Enum
End Module
