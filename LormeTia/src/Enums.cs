/*
 * Gathers numeric code sets as enums nested in one static class, so callers write names such as
 * Enums.TableStatus, plus one small class that pairs a call center status with text. Many enums
 * give several names to one number. Such aliases compare equal and cannot be separate case labels
 * in one switch, and ToString on a shared value may print any of its names. Several enums have no
 * member for 0, so a field of those types that is never set holds an unnamed value. Every number
 * is written out, so reordering members changes nothing, but changing a number changes which name
 * an existing int maps to.
 */
namespace LormeTia;

public static class Enums
{
    #region Public Classes

    /// <summary>
    /// Pairs a call center status with display text. An unset OrderStatusId is 0, which is
    /// AnyOrderStatus. OrderStatusText has no initializer, so it stays null until it is set.
    /// </summary>
    public class OrderStatusUpdateText
    {
    #region Public Properties

        public Enums.CallCenterOrderStatus OrderStatusId { get; set; }
        public string OrderStatusText { get; set; }

    #endregion Public Properties
    }

    #endregion Public Classes

    #region Public Enumerations

    /// <summary>
    /// Values 0 to 6 each name one mix of image source and caption; TextOnly, 0, is also what an
    /// unset field holds.
    /// </summary>
    public enum ButtonImageType : int
    {
        TextOnly = 0,
        VectorImageAndText = 1,
        BitmapImageAndText = 2,
        VectorImageNoText = 3,
        BitmapImageNoText = 4,
        BuiltInImageAndText = 5,
        BuiltInImageNoText = 6,
    }

    /// <summary>
    /// Numbered 0 to 15 with no gaps or aliases. AnyOrderStatus is 0 and therefore the default, so
    /// an unset status reads as AnyOrderStatus rather than as a real stage.
    /// </summary>
    public enum CallCenterOrderStatus : int
    {
        AnyOrderStatus = 0,
        SubmittedAtCallCenter = 1,
        PaidCreditAtCallCenter = 2,
        SentToStore = 3,
        ReceivedAtStore = 4,
        DriverAssigned = 5,
        DriverSentOut = 6,
        DriverReturned = 7,
        OrderPaidAndClosed = 8,
        RecalledAndSubmitted = 9,
        Cancelled = 10,
        Voided = 11,
        Archived = 12,
        NoteAdded = 13,
        CreditCardTransactionVoided = 14,
        CheckedInAtStore = 15,
    }

    /// <summary>
    /// Sale is 0, so an unset value of this type already equals Sale.
    /// </summary>
    public enum CredomaticTransactionType : int
    {
        Sale = 0,
        Adjust = 1,
        Void = 2,
        Reversal = 3,
        BatchInquiry = 4,
        BatchSettlement = 5,
    }

    /// <summary>
    /// The underscored members hold the numbers and the plain names alias them: Purchases is 0,
    /// Adjustments is 1 and Overages is 2.
    /// </summary>
    public enum InventoryReceivedLogType : int
    {
        _regular = 0,
        _shortage = 1,
        _overage = 2,
        Adjustments = _shortage,
        Overages = _overage,
        Purchases = _regular,
    }

    /// <summary>
    /// Uses the same three numbers as the underscored members of InventoryReceivedLogType but is a
    /// separate type, so moving a value between the two needs a cast.
    /// </summary>
    public enum InventoryUsageLogType : int
    {
        _regular = 0,
        _shortage = 1,
        _overage = 2,
    }

    public enum KeyboardSearchType : int
    {
        OrderEntry = 0,
        OrdersList = 1,
        Customers = 2,
        Menu = 3,
    }

    /// <summary>
    /// Starts at 1, so an unset field matches no login method. Every alias shares one of the five
    /// base values; for example, CardSwipe and Card are both 3 and compare equal.
    /// </summary>
    public enum LoginMethod : int
    {
        NumberPad = 1,
        Keyboard = 2,
        Card = 3,
        Fingerprint = 4,
        Ibutton = 5,
        CardSwipe = Card,
        LoginId = NumberPad,
        Number = NumberPad,
        PosMakeMember = Fingerprint,
        UsernamePassword = Keyboard,
        iButtonSN = Ibutton,
        iDevice = Ibutton,
    }

    /// <summary>
    /// No member is 0, so an unset value is neither RegularMenu nor BarMenu.
    /// </summary>
    public enum MenuTypeId : int
    {
        RegularMenu = 1,
        BarMenu = 2,
    }

    /// <summary>
    /// not_defined is 0 and so is also the default value.
    /// </summary>
    public enum ModifierType : int
    {
        not_defined = 0,
        regular = 1,
        exclusive = 2,
        mandatoryexclusive = 3,
        pizzastyle = 4,
        pizzaingredient = 5,
        barmodifier = 6,
        barprep = 7,
    }

    /// <summary>
    /// All three names are 0, so a test against any one of them matches the others.
    /// </summary>
    public enum OnScreenNumberPadType : int
    {
        OrdersListUberEatsAdjustPrice = 0,
        AdjustOrderAmount = OrdersListUberEatsAdjustPrice,
        AdjustUberEatsPrice = OrdersListUberEatsAdjustPrice,
    }

    /// <summary>
    /// Numbered 0 to 16 without gaps; NewOrder is 0 and so is also the default.
    /// </summary>
    public enum OrderEventId : int
    {
        NewOrder = 0,
        Recalled = 1,
        Voided = 2,
        Split = 3,
        Combined = 4,
        Transferred = 5,
        DriverSentOut = 6,
        DriverReturned = 7,
        Comp = 8,
        Hold = 9,
        Settled = 10,
        DrawerReset = 11,
        Archived = 12,
        Scheduled = 13,
        AgeVerified = 14,
        OpenBarTab = 15,
        SettledBarTab = 16,
    }

    /// <summary>
    /// How an order is paid: its TransactionTypes id, as the settle screen names its payment buttons.
    /// </summary>
    public enum PaymentMethods : int
    {
        /// <summary>
        /// Values skip 9 to 12 and 15 to 19. Casting one of those ints gives an unnamed
        /// PaymentMethods value, and Enum.IsDefined returns false for it.
        /// </summary>
        Cash = 1,
        Credit = 2,
        DebitCard = 3,
        GiftCard = 4,
        GiftCertificate = 5,
        RoomCharge = 6,
        ForeignCurrency = 7,
        CustomerAccount = 8,
        Cheque = 13,
        LoyaltyCard = 14,
        InRoomDining = 20,
        MobileCashNet = 21,
        MobilesByMosambee = 22,
        MobilesListener = 23,
        MobilesiPay = 24,
        fuzio = 25,
    }

    public enum PmsAction : int
    {
        Inquiry = 0,
        Post = 1,
    }

    /// <summary>
    /// Micros4700 is 0 and so is the emulation an unset field holds.
    /// </summary>
    public enum PmsEmulation : int
    {
        Micros4700 = 0,
        Msi = 1,
        Mitra = 2,
        OPI = 3,
    }

    /// <summary>
    /// Only three values, 0 to 2, each reachable under two or three names; for example, End,
    /// EndDate and ReservationEndDate are all 2.
    /// </summary>
    public enum ReservationDateMode : int
    {
        ReservationDate = 0,
        StartDate = 1,
        EndDate = 2,
        End = EndDate,
        Reservation = ReservationDate,
        ReservationEndDate = EndDate,
        ReservationStartDate = StartDate,
        Start = StartDate,
    }

    /// <summary>
    /// Regular aliases Reservation at 0, and WaitList and Walkin both alias WaitingList at 1, so a
    /// walk-in and a waiting list entry cannot be told apart by value.
    /// </summary>
    public enum ReservationType : int
    {
        Reservation = 0,
        WaitingList = 1,
        Regular = Reservation,
        WaitList = WaitingList,
        Walkin = WaitingList,
    }

    /// <summary>
    /// Valid is 0, so an unset status already equals Valid.
    /// </summary>
    public enum RewardsCardStatus : int
    {
        Valid = 0,
        NotFound = 1,
        Deactivated = 2,
        Expired = 3,
        NoPoints = 4,
        NotTied = 5,
        Tied = 6,
    }

    public enum RewardsTransactionType : int
    {
        AddLoyaltyValue = 0,
        AddGiftValue = 1,
        AddBonusValue = 2,
        Redeem = 3,
    }

    /// <summary>
    /// Members are not in numeric order: FirstCourseDelivered (11) comes after CheckLaterRequested
    /// (10), with the alias CheckPresented between them.
    /// </summary>
    public enum TableStatus : int
    {
        Available = 0,
        Seated = 1,
        DrinkOrderTaken = 2,
        DrinksServed = 3,
        FoodOrderTaken = 4,
        FoodServed = 5,
        ReceiptPrinted = 6,
        Dirty = 7,
        Reserved = 8,
        CheckDelivered = 9,
        CheckLaterRequested = 10,
        /// <summary>
        /// CheckPresented equals ReceiptPrinted (6), Occupied equals Seated (1) and Vacant equals
        /// Available (0).
        /// </summary>
        CheckPresented = ReceiptPrinted,
        FirstCourseDelivered = 11,
        Occupied = Seated,
        OrdersTaken = 12,
        ReFillsOffered = 13,
        TableChanged = 14,
        Vacant = Available,
    }

    public enum TimeInterval : int
    {
        Minute = 0,
        Hour = 1,
    }

    /// <summary>
    /// Successful aliases Valid at 0, and each short name equals an Invalid entry: Password equals
    /// InvalidPassword, and Card equals InvalidCard and InvalidSwipeCard.
    /// </summary>
    public enum UserStatus : int
    {
        Valid = 0,
        Disabled = 1,
        InvalidLoginId = 2,
        InvalidUserName = 3,
        InvalidPassword = 4,
        InvalidUser = 5,
        InvalidCard = 6,
        InvalidIButton = 7,
        Card = InvalidCard,
        InvalidSwipeCard = InvalidCard,
        InvalidUserId = InvalidLoginId,
        LoginId = InvalidLoginId,
        Password = InvalidPassword,
        Successful = Valid,
        Username = InvalidUserName,
        iButton = InvalidIButton,
    }

    public enum eBarSpecialMethod : int
    {
        DeductAmount = 0,
        DeductPercentage = 1,
    }

    /// <summary>
    /// PriceRules.PriceMethod: 0 sets the price outright; any other value takes Price percent off.
    /// </summary>
    public enum eMenuPriceMethodId : int
    {
        /// <summary>
        /// Only 0 has a name, so any other price method shows up as an unnamed value of this type.
        /// </summary>
        SetPrice = 0
    }

    public enum eBarSpecialType : int
    {
        BarMenuItem = 0,
        MenuCategory = 1,
    }

    public enum eBarTabTypeID : int
    {
        NameOnly = 0,
        PreAuth = 1,
    }

    /// <summary>
    /// Members are listed out of numeric order, with Cilantro 32 and Basil 33 placed among the low
    /// numbers. Still, the values cover 0 to 50 once each with no aliases, so any int in that range
    /// names exactly one image, and NoImage is the default.
    /// </summary>
    public enum eBuiltInImage : int
    {
        NoImage = 0,
        Anchovy = 1,
        Artichoke = 2,
        Avocado = 3,
        Bacon = 4,
        Basil = 33,
        BellPepper = 5,
        Broccoli = 6,
        Cheese = 7,
        Chicken = 8,
        ChiliPepper = 9,
        Cilantro = 32,
        Eggplant = 10,
        Garlic = 11,
        Ham = 12,
        Hamburger = 13,
        Mushroom = 14,
        Olive = 15,
        Onion = 16,
        Pepperoni = 17,
        Pineapple = 18,
        Sausage = 19,
        Shrimp = 20,
        Steak = 21,
        Tomato = 22,
        Strawberry = 23,
        Blueberry = 24,
        Apple = 25,
        Cherry = 26,
        Lemon = 27,
        Orange = 28,
        EnergyDrink = 29,
        ChickenWings = 30,
        BaconAndEggs = 31,
        TomatoWedges = 34,
        Jar = 35,
        Salami = 36,
        Cake = 37,
        Tiramisu = 38,
        Cheesecake = 39,
        SodaCan = 40,
        Bottle = 41,
        FrenchFries = 42,
        OnionRings = 43,
        Turkey = 44,
        Pasta = 45,
        Pita = 46,
        Zucchini = 47,
        CheeseWheel = 48,
        CheeseSlice = 49,
        PizzaInBox = 50
    }

    public enum eCallerIDBoxInterface : int
    {
        eSerialPort = 0,
        eEthernet = 1,
        /// <summary>
        /// Rs232 aliases eSerialPort, so both names are 0.
        /// </summary>
        Rs232 = eSerialPort,
    }

    /// <summary>
    /// Six distinct values, 0 to 5, with DatacapPDCX as the default.
    /// </summary>
    public enum eDatacapIntegrationType : int
    {
        DatacapPDCX = 0,
        DatacapEMV = 1,
        MercuryPDCX = 2,
        MercuryE2E = 3,
        MercuryEMV = 4,
        Classic_Web_Service_Format = 5,
    }

    /// <summary>
    /// The underscored members 0 to 11 are the base codes, and most plain names alias one of them;
    /// for example, Reload, AddValue and GiftReload are all 6. Four plain names add new values:
    /// DeactivateCard 12, GetStatus 13, Liabdata 14 and ReissueLoadBalance 15.
    /// </summary>
    public enum eGIFTePayTranCode : int
    {
        _issue = 0,
        _voidIssue = 1,
        _sale = 2,
        _return = 3,
        _voidSale = 4,
        _voidReturn = 5,
        _reload = 6,
        _voidReload = 7,
        _balance = 8,
        _noNSFSale = 9,
        _cashOut = 10,
        _getPrepaidStripe = 11,
        ActivateDefault = _issue,
        Activation = _issue,
        ActiveCard = _issue,
        AddValue = _reload,
        Balance1 = _balance,
        CashOut = _cashOut,
        DeactivateCard = 12,
        GetStatus = 13,
        GiftVoidActivate = _voidIssue,
        GiftVoidReload = _voidReload,
        Liabdata = 14,
        ReissueLoadBalance = 15,
        Reload = _reload,
        ReloadVoid = _voidReload,
        Void = _voidSale,
        Voidtran = _voidSale,
        ACTIVATE = _issue,
        BALANCE = _balance,
        REFUND = _return,
        VOID_RELOAD = _voidReload,
        VOID_SALE = _voidSale,
        /// <summary>
        /// GiftStatus is the balance code 8, unlike GetStatus in this enum, which is its own value
        /// 13.
        /// </summary>
        GiftStatus = _balance,
        GiftDeactivate = DeactivateCard,
        GiftReload = _reload,
        GiftReturn = _return,
        GiftCashOut = _cashOut,
    }

    /// <summary>
    /// _log is 5 and _deactivate is 6, the reverse of their listed order. ReissueLoadBalance 7 and
    /// SingleColumnOnly 8 are new values, while every other plain name aliases 0 to 6.
    /// </summary>
    public enum eGiftCardScreenMode : int
    {
        _activate = 0,
        _addValue = 1,
        _balance = 2,
        _return = 3,
        _cashOut = 4,
        _deactivate = 6,
        _log = 5,
        Activate = _activate,
        ActivateGiftCard = _activate,
        AddValue = _addValue,
        CardStatus = _balance,
        CashOut = _cashOut,
        CheckBalance = _balance,
        Deactivate = _deactivate,
        DeactivateGiftCard = _deactivate,
        /// <summary>
        /// Here GetStatus aliases _balance (2), whereas eGIFTePayTranCode.GetStatus is 13, so the
        /// same name does not carry over between the two enums.
        /// </summary>
        GetStatus = _balance,
        RechargeGiftCard = _addValue,
        ReissueLoadBalance = 7,
        ReturnGiftCard = _return,
        ReturnItem = _return,
        ServiceLog = _log,
        SurrenderCard = _cashOut,
        SingleColumnOnly = 8,
    }

    /// <summary>
    /// NotFound is 0, so an unset card type already reads as NotFound.
    /// </summary>
    public enum eGiftCardTypeID : int
    {
        NotFound = 0,
        GiftCardOnly = 1,
        LoyaltyCardOnly = 2,
        Both = 3,
        Pending = 4,
    }

    /// <summary>
    /// Automatic is 0 and therefore the default; the four manual percentages take 1 to 4 and
    /// FixedAmount takes 5.
    /// </summary>
    public enum eGratuityTypeID : int
    {
        Automatic = 0,
        ManualPercentage1 = 1,
        ManualPercentage2 = 2,
        ManualPercentage3 = 3,
        ManualPercentage4 = 4,
        FixedAmount = 5
    }

    /// <summary>
    /// Deleted, NotHeld and OnHold alias RemoveItem 3, NewItem 0 and HoldItem 2. Voided jumps to 9,
    /// which leaves 8 unnamed.
    /// </summary>
    public enum eItemStatusID : int
    {
        NewItem = 0,
        RecallItem = 1,
        HoldItem = 2,
        RemoveItem = 3,
        CompItem = 4,
        ComboDiscountItem = 5,
        TimeBasedActive = 6,
        TimeBasedStopped = 7,
        Deleted = RemoveItem,
        NotHeld = NewItem,
        OnHold = HoldItem,
        Voided = 9,
    }

    /// <summary>
    /// Starts at 1, so an unset item type is an unnamed 0. Values 1 to 22 are the base types. Later
    /// names either alias one of them (Drink, OrderItem and BarMenuItem are all 3) or add new
    /// values from 23 to 38, with 32 skipped.
    /// </summary>
    public enum eItemTypeId : int
    {
        RegularItem = 1,
        PizzaItem = 2,
        BarItem = 3,
        RetailItem = 4,
        MiscItem = 5,
        Surcharge = 6,
        GiftCard = 7,
        RegularModifier = 8,
        BarModifier = 9,
        ComboDiscount = 10,
        PizzaStyle = 11,
        PizzaIngredient = 12,
        PizzaPrepItem = 13,
        DeliveryCharge = 14,
        TakeOutCharge = 15,
        ItemInstruction = 16,
        CustomerAccountPayment = 17,
        BottleDeposit = 18,
        RegularModifierLevel = 19,
        BarModifierLevel = 20,
        RegularModifierGroup = 21,
        MenuCategory = 22,
        Bar = BarItem,
        BarItemModifiers = BarModifier,
        BarMenuItem = BarItem,
        BarMenuItems = BarItem,
        BarMenuModifier = BarModifier,
        BarModItem = BarModifier,
        BarModifierLevels = BarModifierLevel,
        BarOptional = BarModifier,
        BarPrepack = 23,
        Bar_Menu_Item = BarItem,
        Bottle = BottleDeposit,
        BulkComboItem = 24,
        BulkItem = 25,
        CarryOutCharge = TakeOutCharge,
        Category = MenuCategory,
        ContainerPrice = 26,
        Coupon = 27,
        CustAcct = CustomerAccountPayment,
        DD = 28,
        Drink = BarItem,
        ITEM = 29,
        ItemSales = 30,
        ItemSalesModifierGroups = RegularModifierGroup,
        ItemSalesModifierLevels = RegularModifierLevel,
        ItemSalesModifiers = RegularModifier,
        MenuCategories = MenuCategory,
        MenuItem = RegularItem,
        Menu_Item = RegularItem,
        Misc = MiscItem,
        Misc_Modifier = 31,
        Modifier = RegularModifier,
        ModifierGroup = RegularModifierGroup,
        ModifierLevel = RegularModifierLevel,
        OrderItem = BarItem,
        PizzaMenuItem = PizzaItem,
        PizzaSize = PizzaStyle,
        PizzaTopping = PizzaIngredient,
        PrepItem = PizzaPrepItem,
        PrepType = 33,
        Prepack = 34,
        RP = 35,
        RegularItemMenuItem = RegularItem,
        RegularItems = RegularItem,
        RegularMenuItem = RegularItem,
        Regular = RegularItem,
        RegularMenuModifier = RegularModifier,
        RestaurantMenuItem = RegularItem,
        RestaurantModifier = RegularModifier,
        RetailScannedItem = RetailItem,
        Takeout = TakeOutCharge,
        Tip = 36,
        Void = 37,
        Discount = 38,
    }

    /// <summary>
    /// Fixed is 0 and therefore the default.
    /// </summary>
    public enum eLineItemDiscountType : int
    {
        Fixed = 0,
        Percentage = 1,
    }

    /// <summary>
    /// Runs from 1 to 51 with 46 and 48 unnamed. No member is 0, so an unset category matches none.
    /// </summary>
    public enum eLocationSettingCategory : int
    {
        _generalSettings = 1,
        _receiptPrinter = 2,
        _prepPrinters = 3,
        _orderEntry = 4,
        _userInterface = 5,
        _receiptSettings = 6,
        _customText = 7,
        _menuItemPrinting = 8,
        _suggestedGratuities = 9,
        _prepPrintersMenuItems = 10,
        _prepPrintersModifiers = 11,
        _prepPrinterSettings = 12,
        _storeInformation = 13,
        _security = 14,
        _autoLogout = 15,
        _settleScreen = 16,
        _currencyPresets = 17,
        _pizzaMenu = 18,
        _pizzaMenuSettings = 19,
        _ingredientAbbreviations = 20,
        _labelPrinters = 21,
        _labelPrinterSettings = 22,
        _managerScreen = 23,
        _employees = 24,
        _serverBanking = 25,
        _timeClockAndSchedule = 26,
        _cardReader = 27,
        _cardSpecifications = 28,
        _endOfDay = 29,
        _drawerReset = 30,
        _barMenu = 31,
        _barMenuSettings = 32,
        _retailModule = 33,
        _deliveries = 34,
        _regularMenu = 35,
        _barTabs = 36,
        _discounts = 37,
        _reports = 38,
        _images = 39,
        _database = 40,
        _giftCards = 41,
        _loyaltyCards = 42,
        _barcodescanner = 43,
        _creditCards = 44,
        _remoteDisplay = 45,
        _orderEntryButtons = 47,
        _phoneNumberFormat = 49,
        _hotelInterface = 50,
        _onScreenClock = 51,
    }

    /// <summary>
    /// Six base values, 0 to 5, and every plain name aliases one of them; for example, DateTime,
    /// DateType and DateVal are all 1.
    /// </summary>
    public enum eLocationSettingDataType : int
    {
        _boolean = 0,
        _date = 1,
        _numeric = 2,
        _string = 3,
        _time = 4,
        _registry = 5,
        Boolean = _boolean,
        BooleanVal = _boolean,
        DateTime = _date,
        DateType = _date,
        DateVal = _date,
        NumericType = _numeric,
        NumericVal = _numeric,
        RegistryVal = _registry,
        StringType = _string,
        StringVal = _string,
        StringValue = _string,
        TimeVal = _time,
    }

    public enum eLogFileType : int
    {
        CreditCards = 0,
        ErrorLog = 1,
        Generic = 2,
        PMS = 3,
    }

    /// <summary>
    /// PointsRedeemed aliases points (2); SVS adds the new value 3.
    /// </summary>
    public enum eLoyaltyCardMethod : int
    {
        none = 0,
        amount = 1,
        points = 2,
        PointsRedeemed = points,
        SVS = 3,
    }

    public enum eLoyaltyCardService : int
    {
        LocalDb = 0,
        Cloud = 1,
    }

    /// <summary>
    /// Base reports run from 0 to 27, and later names mostly alias them (VoidsReport equals
    /// OrderVoids, 13). PLUListWithPrice 28 and RunInventory 29 are the only new values.
    /// </summary>
    public enum eMiniReportType : int
    {
        BarItemSalesByServer = 0,
        CompsByItemType = 1,
        CreditCardGratuities = 2,
        CreditCardTransactions = 3,
        InventoryUsage = 4,
        InventoryLowStock = 5,
        InventoryShrinkage = 6,
        ItemSalesByType = 7,
        LineItemDiscounts = 8,
        MandatoryGratuities = 9,
        NonCashGratuities = 10,
        NonCashGratuitiesDetail = 11,
        OpenPreAuth = 12,
        OrderVoids = 13,
        PermissionOverrides = 14,
        PLUListByName = 15,
        PLUListByPLU = 16,
        PriceChanges = 17,
        Refunds = 18,
        SalesByHour = 19,
        SalesByItemType = 20,
        SalesByOrderType = 21,
        SalesByPosStation = 22,
        SalesByServer = 23,
        SalesByRevenueCenter = 24,
        TimeSheet = 25,
        TransactionDetails = 26,
        BarSalesReport = 27,
        CreditCardDetailReport = CreditCardTransactions,
        CreditCardGratuitiesReport = CreditCardGratuities,
        ItemSalesReport = ItemSalesByType,
        NonCashGratuitiesDetailReport = NonCashGratuitiesDetail,
        NonCashGratuitiesReport = NonCashGratuities,
        PLUList = PLUListByName,
        PLUListWithPrice = 28,
        PermissionOverridesLog = PermissionOverrides,
        PreAuthReport = OpenPreAuth,
        RefundsReport = Refunds,
        RunInventory = 29,
        TimeSheetReport = TimeSheet,
        VoidsReport = OrderVoids,
    }

    /// <summary>
    /// Values 0 to 40 are the base entries. Later names alias those or add 41 to 61, with 50 and 51
    /// skipped. Because aliases are equal values, eMessageText equals smsMessage (40) and
    /// eMessageSubject equals employeeMessageSubject (13).
    /// </summary>
    public enum eOnScreenKeyboardType : int
    {
        blockCustomer = 0,
        miscItem = 1,
        loginUsername = 2,
        loginPassword = 3,
        endOfDayNote = 4,
        payoutNote = 5,
        webOrderStatus = 6,
        weborderReadyTime = 7,
        hotelRoomNumber = 8,
        customernameprompt = 9,
        changebartabname = 10,
        prepalert = 11,
        prepmessage = 12,
        employeeMessageSubject = 13,
        employeeMessageBody = 14,
        miscItemModifier = 15,
        ageVerification = 16,
        setBarTabName = 17,
        callCenterSendMessage = 18,
        blockedPhoneNumberReason = 19,
        addNote = 20,
        giftCardTransactionVoidReason = 21,
        settleScreenCustomerAccountFilter = 22,
        orderListUberEatsDenyOrderReason = 23,
        orderListUberEatsAdjustPriceReason = 24,
        orderItemGuestName = 25,
        changeGuestName = 26,
        orderItemNotes = 27,
        manualCreditAuthCode = 28,
        reservationsFirstName = 29,
        reservationsLastName = 30,
        reservationsEmail = 31,
        reservationsOccasion = 32,
        reservationsPreferredSection = 33,
        reservationsNotes = 34,
        rewardsCardLookupOrderEntryScreen = 35,
        rewardsPhoneLookupOrderEntryScreen = 36,
        rewardsEmailLookupOrderEntryScreen = 37,
        newDeviceVerificationCode = 38,
        smsRecipient = 39,
        smsMessage = 40,
        AddGuestName = orderItemGuestName,
        AddMiscItembutton = miscItem,
        AddTipToPayment = 41,
        AddUnnamedTab = 42,
        AgeVerificationDescription = ageVerification,
        Alpha = 43,
        AlphaNumeric = 44,
        BarTab = 45,
        BarTabName = setBarTabName,
        ChangeItemNote = orderItemNotes,
        CreditManualAuthCode = manualCreditAuthCode,
        CustomerAccountsFilter = settleScreenCustomerAccountFilter,
        DeliveriesVerificationCode = newDeviceVerificationCode,
        Email = 46,
        EmailAddress = 47,
        EndOfDayNotes = endOfDayNote,
        FirstName = reservationsFirstName,
        GuestName = orderItemGuestName,
        LastName = reservationsLastName,
        Memo = 48,
        Notes = addNote,
        Numeric = 49,
        OSKB_PASSWORD = loginPassword,
        OSKB_USERNAME = loginUsername,
        Occasion = reservationsOccasion,
        OnlineOrderAdjustPriceReason = orderListUberEatsAdjustPriceReason,
        OnlineOrderStoreRejectedReason = orderListUberEatsDenyOrderReason,
        OrderItemNote = orderItemNotes,
        OrderQSName = 52,
        Password = loginPassword,
        PayoutNotes = payoutNote,
        PhoneNumber = 53,
        PreferredSection = reservationsPreferredSection,
        ReservationEmail = reservationsEmail,
        ReservationName = 54,
        ReservationNotes = reservationsNotes,
        ReservationPartySize = 55,
        ReservationPhone = 56,
        ReservationTable = 57,
        RewardsCardLookup = rewardsCardLookupOrderEntryScreen,
        RewardsEmailLookup = rewardsEmailLookupOrderEntryScreen,
        RewardsPhoneLookup = rewardsPhoneLookupOrderEntryScreen,
        SmsToNumber = smsRecipient,
        TextAllCapsUseKeyboardKeyboard = 58,
        TextInput = 59,
        Ticket = 60,
        UberEatsAdjustPriceReason = orderListUberEatsAdjustPriceReason,
        UberEatsDenyOrderReason = orderListUberEatsDenyOrderReason,
        VoidGiftCardTransaction = giftCardTransactionVoidReason,
        GiftCardVoidTransactionReason = giftCardTransactionVoidReason,
        XamarinNotesMixed = 61,
        eMessageSubject = employeeMessageSubject,
        eMessageText = smsMessage,
    }

    public enum ePhoneNumberType : int
    {
        eLandLine = 0,
        eMobilePhone = 1,
    }

    /// <summary>
    /// Epson_Generic aliases Epson (1) and Pstar aliases Star (2). The remaining names are distinct
    /// values up to 12, and None, 0, is the default.
    /// </summary>
    public enum ePrinterMode : int
    {
        None = 0,
        Epson = 1,
        Star = 2,
        Windows = 3,
        Bicolor = 4,
        Epson_Generic = Epson,
        Epson_Legacy = 5,
        HtmlToSqlEpson = 6,
        HtmlToSqlPcMiniPrinter = 7,
        ModeChar = 8,
        ModePage = 9,
        PRINTER_MODE_EPSON_FROG = 10,
        PRINTER_MODE_EPSON_MT = 11,
        PRINTER_MODE_POSBOX = 12,
        Pstar = Star,
    }

    /// <summary>
    /// Starts at 1, so 0 is unnamed. The short names alias the four search modes; for example,
    /// byPLU equals SearchByPLU (2).
    /// </summary>
    public enum eRetailSearchType : int
    {
        SearchByName = 1,
        SearchByPLU = 2,
        SearchBySKU = 3,
        ShowFavorites = 4,
        ByName = SearchByName,
        BySKU = SearchBySKU,
        byPLU = SearchByPLU,
        favorites = ShowFavorites,
    }

    public enum eSMSPhoneRulesMethod : int
    {
        ByCustomer = 0,
        ByPhonePrefix = 1,
    }

    /// <summary>
    /// Every member is a distinct value from 0 to 64 with no aliases. So NO_SCREEN (33), NoScreen
    /// (34) and None (35) are three different values, and a test against one does not match the
    /// others.
    /// </summary>
    public enum eScreenID : int
    {
        pos = 0,
        backoffice = 1,
        All = 2,
        Button = 3,
        CollectMoney = 4,
        Common = 5,
        Common_Text = 6,
        CompsScreen = 7,
        EndOfDay = 8,
        EndOfDayScreen = 9,
        EndOfDayUtility = 10,
        EndShift = 11,
        General = 12,
        GeneralInventoryScreen = 13,
        GeneralOrderViewS = 14,
        Generic = 15,
        GenericWords = 16,
        GlobalForAllScreens = 17,
        GlobalTran = 18,
        InventoryModule = 19,
        LangOnly = 20,
        Main = 21,
        MainNav = 22,
        Manager = 23,
        Micros3700 = 24,
        MiniReports = 25,
        MiniReportsControl = 26,
        MiniReportsForm = 27,
        MiniReportsManagerScreen = 28,
        MiniReportsScreen = 29,
        MiscText = 30,
        Miscellaneous = 31,
        MultipleScreens = 32,
        NO_SCREEN = 33,
        NoScreen = 34,
        None = 35,
        Order = 36,
        OrderEntry = 37,
        Orders = 38,
        PermissionOverridesLogrpt = 39,
        PointOfSale = 40,
        Popups = 41,
        PosForm = 42,
        Printing = 43,
        PublicWords = 44,
        REPORTS = 45,
        Report = 46,
        ReportEnglish = 47,
        Reporting = 48,
        ReportsScreen = 49,
        ReportsV2 = 50,
        RoomCharge = 51,
        RptHeaders = 52,
        Screen75 = 53,
        ScreenGeneric = 54,
        SharedText = 55,
        SubReports = 56,
        Tickets = 57,
        diGeneral = 58,
        globalTrans = 59,
        mainWindow = 60,
        mcPOSScreen = 61,
        mini = 62,
        shrink = 63,
        POSPlaceOrder = 64,
    }

    /// <summary>
    /// The base modes are _number 0, _gratuity 1 and _amount 2, and GratuityAmount and
    /// ChequeGratuity both alias 1. ChequeTotal 3 and None 4 are new values.
    /// </summary>
    public enum eSettleScreenChequeMode : int
    {
        _number = 0,
        _gratuity = 1,
        _amount = 2,
        ChequeAmount = _amount,
        ChequeGratuity = _gratuity,
        ChequeNumber = _number,
        ChequeTotal = 3,
        GratuityAmount = _gratuity,
        None = 4,
    }

    /// <summary>
    /// CurrencyField, TextField and TotalField are 0 to 2, each with several aliases; Numeric, 3,
    /// is the only extra value.
    /// </summary>
    public enum eSettleScreenCustomPaymentMode : int
    {
        CurrencyField = 0,
        TextField = 1,
        TotalField = 2,
        Currency = CurrencyField,
        CustomPaymentCurrencyField = CurrencyField,
        CustomPaymentTextField = TextField,
        CustomPaymentTotalField = TotalField,
        Numeric = 3,
        Text = TextField,
        Total = TotalField,
    }

    /// <summary>
    /// Amount aliases 0, while Gratuity and SetGratuity both alias 1. SelectTotalOrAmount 2 and
    /// None 3 are new values.
    /// </summary>
    public enum eSettleScreenCustomerAccountTransactionMode : int
    {
        _amount = 0,
        _gratuity = 1,
        Amount = _amount,
        Gratuity = _gratuity,
        SelectTotalOrAmount = 2,
        SetGratuity = _gratuity,
        None = 3,
    }

    /// <summary>
    /// Keys of the settle screen's customer account number pad beside the digits 0 to 9, numbered
    /// as the other settle pads number them: 100 OK (the submit confirmation sends 100), 99 clear,
    /// 199 the gratuity field, 299 the second field. The signature slip key takes 300.
    /// </summary>
    public enum eNumberPadButtons : int
    {
        ACC_Clear = 99,
        ACC_OK = 100,
        ACC_Gratuity_Clear = 199,
        ACC_Tips_Clear = 299,
        ACC_Print_Signature_Slip = 300,
    }

    /// <summary>
    /// Three values, each reachable under an underscored name and a plain name.
    /// </summary>
    public enum eSettleScreenManualCreditMode : int
    {
        _authcode = 0,
        _gratuity = 1,
        _total = 2,
        AuthCode = _authcode,
        Gratuity = _gratuity,
        Total = _total,
    }

    /// <summary>
    /// The c-prefixed names alias the three copy choices, 0 to 2. ByEntry through Void are separate
    /// values, 3 to 7.
    /// </summary>
    public enum eSignatureSlipType : int
    {
        CustomerCopy = 0,
        MerchantCopy = 1,
        BothCopies = 2,
        ByEntry = 3,
        ByOrderId = 4,
        ByShift = 5,
        Sale = 6,
        Void = 7,
        cBothSlips = BothCopies,
        cCustomerSlip = CustomerCopy,
        cMerchantSlip = MerchantCopy,
    }

    /// <summary>
    /// Runs from 1 to 16 with no 0 member, so an unset value matches no summary.
    /// </summary>
    public enum eSummaryType : int
    {
        BarTabs = 1,
        CashDrops = 2,
        CashPaidOut = 3,
        CreditCards = 4,
        Deliveries = 5,
        DrawerResetLog = 6,
        DriverDeposits = 7,
        EndOfDayLog = 8,
        EndShiftLog = 9,
        GiftCards = 10,
        GiftCardTransactions = 11,
        Orders = 12,
        ServerDeposits = 13,
        Transactions = 14,
        UserAccessLog = 15,
        PMS = 16
    }

    /// <summary>
    /// Taxes.TaxRateId values that the code names. Rate 5 is the one listed even with no tax
    /// values (the misc item and surcharge code test for 5), so a non-taxable and a newly added
    /// rate are both 5.
    /// </summary>
    public enum eTaxRateId : int
    {
        NonTaxable = 5,
        NewTaxRate = NonTaxable
    }

    /// <summary>
    /// Numbered 1 to 22 with no 0 member. Login, AcctTransaction and PaymentReceived alias
    /// UserLogin 1, HouseAccountTransaction 6 and HouseAccountPayment 10.
    /// </summary>
    public enum eUserAction : int
    {
        UserLogin = 1,
        NewOrder = 2,
        EditOrder = 3,
        SettleOrder = 4,
        SplitOrder = 5,
        HouseAccountTransaction = 6,
        CashPaidOut = 7,
        DriverCashIn = 8,
        GiftCardAddValue = 9,
        HouseAccountPayment = 10,
        CashDrop = 11,
        Comp = 12,
        RetailTransaction = 13,
        SettleOrderGiftCard = 14,
        PMSCardVerify = 15,
        PMSCardRoomPost = 16,
        VoidOrder = 17,
        TransferOrder = 18,
        TransferDriver = 19,
        NoSale = 20,
        NoSaleAttempt = 21,
        VoidTransaction = 22,
        AcctTransaction = HouseAccountTransaction,
        Login = UserLogin,
        PaymentReceived = HouseAccountPayment,
    }

    /// <summary>
    /// PINPADNONE is 0 and so is also the default.
    /// </summary>
    public enum enumDatacapPadType : int
    {
        PINPADNONE = 0,
        VFI1000 = 1,
        VX810 = 2,
        VX805 = 3,
        VX810XPI = 4,
        UIC795 = 5,
        PAD100 = 6,
    }

    /// <summary>
    /// Values are explicit with gaps, from 0 up to UNLISTED_DEVICE_ID at 1000. UIC795 and VX810XPI
    /// also appear in enumDatacapPadType with other numbers, so a cast between the two enums does
    /// not keep the device.
    /// </summary>
    public enum enumDatacapSecureDevice : int
    {
        NODEVICE = 0,
        PDC2 = 1,
        VIVO4500M = 4,
        MTSURESWIPEHID = 11,
        MTMINIMSRHID = 12,
        MTMINIMSRVCOM = 13,
        MTMINIMSR = 14,
        MTSURESWIPEVCOM = 15,
        IDTMSRHID = 17,
        IDTSECUREDMSRHID = 18,
        IDTPOSIXMSRHID = 19,
        VX805XPI = 20,
        VX810XPI = 21,
        VERIFONEMX850 = 22,
        VERIFONEMX915 = 23,
        INGENICOISC250 = 24,
        INGENICOISC250_MERCURY_E2E = 25,
        INGENICOIPP350 = 26,
        UIC795 = 27,
        UIC795SE = 28,
        EQUINOXL5300 = 29,
        MTIPADHID = 30,
        J2650MSRVCOM = 32,
        FECMSRHID = 33,
        FECAERMSRHID = 34,
        ANYSHOPPOSMSRHID = 35,
        IBMSUREPOSMSR = 38,
        MICROSPCWSMSR = 39,
        PIONEERSTM5MSRHID = 40,
        VIVOVEND3 = 41,
        ELOTABLETMSR = 43,
        HPRETAILJACKET = 44,
        HP_RP77800 = 45,
        MTMOTIONHID = 46,
        IDTSECUREMAGHID = 47,
        UNLISTED_DEVICE_ID = 1000,
    }

    #endregion Public Enumerations
}
