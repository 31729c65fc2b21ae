''' <summary>
''' The location setting categories by id, as LocationSettingsUpdate names them. The ids follow
''' LormeTia's eLocationSettingCategory; the categories it lacks come after OnScreenClock (51).
''' </summary>
Public Enum eLocationSettingsCategory As Integer
    ''' <summary>
    ''' The first id is 1 and no member has 0, so a variable of this type left at its default holds
    ''' an unnamed value.
    ''' </summary>
    GeneralSettings = 1
    ReceiptPrinter = 2
    PrepPrinter = 3
    OrderEntry = 4
    UserInterface = 5
    ReceiptSettings = 6
    CustomText = 7
    MenuItemPrinting = 8
    SuggestedGratuities = 9
    PrepPrintersMenuItems = 10
    PrepPrintersModifiers = 11
    PrepPrinterSettings = 12
    StoreInformation = 13
    Security = 14
    AutoLogout = 15
    SettleScreen = 16
    CurrencyPresets = 17
    ''' <summary>
    ''' No member has 18, 19 or 20; such a value still converts to this enum but has no name, so
    ''' ToString gives the bare number.
    ''' </summary>
    LabelPrinters = 21
    LabelPrinterSettings = 22
    ManagerScreen = 23
    Employees = 24
    ServerBanking = 25
    TimeClockSchedule = 26
    CardReader = 27
    CardSpecifications = 28
    EndOfDay = 29
    DrawerReset = 30
    BarMenu = 31
    BarMenuSettings = 32
    Retail = 33
    Deliveries = 34
    RegularMenu = 35
    BarTabs = 36
    Discounts = 37
    Reports = 38
    ''' <summary>
    ''' 39 is skipped here, as are 46 and 48 below.
    ''' </summary>
    Database = 40
    GiftCards = 41
    LoyaltyCards = 42
    BarcodeScanner = 43
    CreditCards = 44
    RemoteDisplay = 45
    OrderEntryButtons = 47
    PhoneNumberFormat = 49
    HotelInterface = 50
    OnScreenClock = 51
    CloudService = 52
    OnlineOrdering = 53
    CallCenter = 54
    Mapping = 55
    Rewards = 56
End Enum
