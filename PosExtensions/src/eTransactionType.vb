''' <summary>
''' Payment transaction types: the ids of the TransactionTypes rows (the seed gives Cash 1, Credit
''' Card 2, Gift Card 4, Gift Certificate 5, Room Charge 6, House Account 8, Check 13, Rewards Card
''' 14, Add Gratuity 15). PreAuth and SellReloadGiftCard take 16 and 17, which the seed leaves free.
''' </summary>
Public Enum eTransactionType
    Cash = 1
    CreditCard = 2
    GiftCard = 4
    GiftCertificate = 5
    RoomCharge = 6
    HouseAccount = 8
    Check = 13
    LoyaltyCard = 14
    Gratuity = 15
    PreAuth = 16
    SellReloadGiftCard = 17
    ''' <summary>
    ''' The tender names of the settle screen's permission list.
    ''' </summary>
    TenderType_Cash = Cash
    TenderType_CreditCardUS = CreditCard
    TenderType_GiftCard = GiftCard
    TenderType_Room = RoomCharge
    TenderType_HouseAccount = HouseAccount
    TenderType_Check = Check
    ''' <summary>
    ''' Tenders that no TransactionTypes row has; numbered apart from the table's ids.
    ''' </summary>
    TenderType_CreditCardCanadian = 101
    TenderType_CreditCardOT = 102
    TenderType_SouthernGiftCard = 103
End Enum
