-- The store database: every table and column that the data logic's SQL and the entity model use.
-- Run by SqlServerHelpers.RunSqlServerScriptNewDb, which puts the new database's name in place of [WelsanexPos].
-- The last batch records the schema version that DatabaseVersionCheck.DatabaseUpdate counts as current.
CREATE DATABASE [WelsanexPos]
GO
USE [WelsanexPos]
GO
CREATE TABLE [dbo].[AgeVerificationLog] (
    [AgeVerificationLogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AgeVerificationMethodId] INT NULL,
    [TicketId] INT NULL,
    [Birthdate] SMALLDATETIME NULL,
    [Description] NVARCHAR(25) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[AgeVerificationMethods] (
    [AgeVerificationMethodId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AgeVerificationMethod] NVARCHAR(25) NULL,
    [ButtonPosition] INT NULL DEFAULT 0,
    [ShowKeyboard] BIT NULL DEFAULT 0,
    [KeyboardPrompt] NVARCHAR(35) NULL
)
GO
CREATE TABLE [dbo].[BarMenu] (
    [BarItemId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ERPID] NVARCHAR(MAX) NULL,
    [Availability] INT NULL DEFAULT 0,
    [BarMenuItem] NVARCHAR(MAX) NULL,
    [Barcode] NVARCHAR(MAX) NULL,
    [BitmapImage] VARBINARY(MAX) NULL,
    [ButtonImageId] INT NULL,
    [ButtonPosition] INT NULL DEFAULT 0,
    [ExcludeFromDiscounts] BIT NULL DEFAULT 0,
    [ExcludeFromSpecialPricing] BIT NULL DEFAULT 0,
    [ItemSku] NVARCHAR(MAX) NULL,
    [MenuCategoryId] INT NULL,
    [Price] FLOAT NULL DEFAULT 0,
    [TimeOff] DATETIME NULL,
    [TimeOn] DATETIME NULL,
    [VectorImage] NVARCHAR(MAX) NULL,
    [Visibility] INT NULL DEFAULT 0,
    [dnButtonBackground] NVARCHAR(MAX) NULL,
    [dnButtonForeground] NVARCHAR(MAX) NULL,
    [dnImagePathId] INT NULL,
    [dnImageType] INT NULL DEFAULT 0,
    [ExcludeFromEventPricing] BIT NULL DEFAULT 0,
    [RevenueCenterId] INT NULL DEFAULT 0,
    [WebImageId] INT NULL DEFAULT 0,
    [WebDescription] VARCHAR(255) NULL,
    [dnButtonImagePathFill] VARCHAR(50) NULL
)
GO
CREATE TABLE [dbo].[BarMenuSpecials] (
    [SpecialPriceId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Amount] FLOAT NULL DEFAULT 0,
    [ApplyDiscountOptionals] BIT NULL DEFAULT 0,
    [BarCategoryId] INT NULL,
    [BarItemId] INT NULL,
    [DayOfWeek] INT NULL DEFAULT 0,
    [Disable] BIT NULL DEFAULT 0,
    [EndTime] DATETIME NULL,
    [PriceMethod] INT NULL DEFAULT 0,
    [ShowOnList] BIT NULL DEFAULT 0,
    [SpecialName] NVARCHAR(MAX) NULL,
    [SpecialType] INT NULL DEFAULT 0,
    [SpecialTypeNumeric] INT NOT NULL DEFAULT 0,
    [StartTime] DATETIME NULL
)
GO
CREATE TABLE [dbo].[BarOptionals] (
    [BarOptionalId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BarOptionalName] NVARCHAR(50) NULL,
    [PrepText] NVARCHAR(50) NULL,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Visibility] INT NULL DEFAULT 0,
    [Price] FLOAT NULL DEFAULT 0,
    [AllCategories] BIT NULL DEFAULT 0,
    [Category1] INT NULL DEFAULT 0,
    [Category2] INT NULL DEFAULT 0,
    [Category3] INT NULL DEFAULT 0,
    [Category4] INT NULL DEFAULT 0,
    [Category5] INT NULL DEFAULT 0,
    [RevenueCenterId] INT NULL,
    [ERPID] NVARCHAR(32) NULL,
    [ButtonImageId] INT NULL,
    [Language2] NVARCHAR(64) NULL,
    [PrepTextLanguage2] NVARCHAR(64) NULL,
    [dnButtonBackground] NVARCHAR(50) NULL,
    [dnButtonImagePathFill] NVARCHAR(50) NULL,
    [dnButtonForeground] NVARCHAR(50) NULL,
    [dnImageType] INT NULL DEFAULT 0,
    [dnImagePathId] INT NULL,
    [BitmapImage] VARBINARY(MAX) NULL,
    [VectorImage] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[BarPrep] (
    [BarPrepId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BarPrepName] NVARCHAR(MAX) NULL,
    [BitmapImage] VARBINARY(MAX) NULL,
    [ButtonImageId] INT NULL,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Language2] NVARCHAR(MAX) NULL,
    [PrepTextLanguage2] NVARCHAR(MAX) NULL,
    [VectorImage] NVARCHAR(MAX) NULL,
    [Visibility] INT NULL DEFAULT 0,
    [dnButtonBackground] NVARCHAR(MAX) NULL,
    [dnButtonForeground] NVARCHAR(MAX) NULL,
    [dnButtonImagePathFill] NVARCHAR(MAX) NULL,
    [dnImagePathId] INT NULL,
    [dnImageType] INT NULL DEFAULT 0,
    [PrepText] NVARCHAR(50) NULL
)
GO
CREATE TABLE [dbo].[BarRecipeCategories] (
    [BarRecipeCategoryId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BarRecipeCategory] NVARCHAR(50) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[BarRecipes] (
    [BarRecipeId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BarRecipeName] NVARCHAR(50) NULL,
    [BarRecipeIngredients] NVARCHAR(MAX) NULL,
    [BarRecipeDesc] NVARCHAR(MAX) NULL,
    [ImageId] INT NULL,
    [BarRecipeCategoryId] INT NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[BarTabs] (
    [BarTabId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Amount] FLOAT NULL DEFAULT 0,
    [BarTabNumber] FLOAT NULL DEFAULT 0,
    [TicketId] INT NULL,
    [Hide] BIT NULL DEFAULT 0,
    [PreAuthTransactionId] INT NULL,
    [CustomerName] NVARCHAR(50) NULL,
    [TimeDateStamp] DATETIME2(7) NULL DEFAULT GETDATE(),
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[BusinessDayLog] (
    [LogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TextReport] NVARCHAR(MAX) NULL,
    [UserId] INT NULL,
    [SpecialEventId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [HistoricalNotes] NVARCHAR(MAX) NULL,
    [TemperatureId] INT NULL,
    [WeatherImageId] INT NULL,
    [Id] INT NULL
)
GO
CREATE TABLE [dbo].[CallCenterPayments] (
    [Id] UNIQUEIDENTIFIER NOT NULL PRIMARY KEY DEFAULT NEWID(),
    [TicketId] INT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [Description] NVARCHAR(MAX) NULL,
    [Notes] NVARCHAR(MAX) NULL,
    [Amount] FLOAT NOT NULL DEFAULT 0,
    [AmountTendered] FLOAT NOT NULL DEFAULT 0,
    [AmountWillTender] FLOAT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[CallCenterPrepPrinters] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PrinterId] INT NOT NULL DEFAULT 0,
    [PrinterMode] INT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[CallCenterStores] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StoreId] NVARCHAR(MAX) NULL,
    [StoreName] NVARCHAR(MAX) NULL,
    [Address] NVARCHAR(MAX) NULL,
    [Phone] NVARCHAR(MAX) NULL,
    [OpenTime] DATETIME NOT NULL DEFAULT GETDATE(),
    [CloseTime] DATETIME NOT NULL DEFAULT GETDATE(),
    [OpenHoursDesc] NVARCHAR(MAX) NULL,
    [EnforceHours] BIT NOT NULL DEFAULT 0,
    [Day1] BIT NOT NULL DEFAULT 0,
    [Day2] BIT NOT NULL DEFAULT 0,
    [Day3] BIT NOT NULL DEFAULT 0,
    [Day4] BIT NOT NULL DEFAULT 0,
    [Day5] BIT NOT NULL DEFAULT 0,
    [Day6] BIT NOT NULL DEFAULT 0,
    [Day7] BIT NOT NULL DEFAULT 0,
    [Email] NVARCHAR(100) NULL
)
GO
CREATE TABLE [dbo].[CallerIdEntries] (
    [CallerIdEntryId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LogId] INT NULL,
    [CallerIDString] NVARCHAR(255) NULL,
    [CallerIDLine] NVARCHAR(255) NULL,
    [CallerIdPhone] NVARCHAR(255) NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [CallerIdName] NVARCHAR(255) NULL,
    [CallerIdIO] NVARCHAR(255) NULL,
    [CallerIdType] INT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[CashDrops] (
    [CashDropId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DrawerResetId] INT NULL DEFAULT 0,
    [Archived] BIT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [Amount] FLOAT NULL DEFAULT 0,
    [UserId] INT NULL,
    [CashDrawerId] INT NULL,
    [TerminalId] INT NULL,
    [DrawerReset] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[CloudbedsTransactions] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TransactionType] NVARCHAR(MAX) NULL,
    [Request] NVARCHAR(MAX) NULL,
    [Response] NVARCHAR(MAX) NULL,
    [StatusCode] NVARCHAR(MAX) NULL,
    [RecordId] NVARCHAR(MAX) NULL,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[Combos] (
    [ComboId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] NVARCHAR(50) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [Price] FLOAT NULL DEFAULT 0,
    [Upsize] FLOAT NULL DEFAULT 0,
    [Expires] DATETIME NULL,
    [TimeOn] DATETIME NULL,
    [TimeOff] DATETIME NULL,
    [Category1] INT NULL DEFAULT 0,
    [Category2] INT NULL DEFAULT 0,
    [Category3] INT NULL DEFAULT 0,
    [Category4] INT NULL DEFAULT 0,
    [Category5] INT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[creditcardSequenceNumber] (
    [Sequence] INT NULL DEFAULT 0,
    [SequenceDate] DATETIME NULL
)
GO
CREATE TABLE [dbo].[CreditCardTransactions] (
    [TransactionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CashBack] FLOAT NULL DEFAULT 0,
    [Archived] BIT NULL DEFAULT 0,
    [BarTabId] INT NULL,
    [CTroutD] INT NULL DEFAULT 0,
    [Captured] BIT NULL DEFAULT 0,
    [Card4] NVARCHAR(MAX) NULL,
    [CardIssuer] NVARCHAR(MAX) NULL,
    [CardMember] NVARCHAR(MAX) NULL,
    [CommercialCard] BIT NULL DEFAULT 0,
    [CommercialCardType] NVARCHAR(MAX) NULL,
    [CustomerCode] NVARCHAR(MAX) NULL,
    [EncStr1] NVARCHAR(MAX) NULL,
    [EncStr2] NVARCHAR(MAX) NULL,
    [FollowOn] INT NULL DEFAULT 0,
    [Gratuity] FLOAT NULL DEFAULT 0,
    [IsHideDelete] BIT NULL DEFAULT 0,
    [MPAcqRefData] NVARCHAR(MAX) NULL,
    [MPRecordNo] NVARCHAR(MAX) NULL,
    [OrderId] INT NULL,
    [PosStationId] INT NULL,
    [ServerId] INT NULL,
    [Swiped] BIT NULL DEFAULT 0,
    [TicketEntryId] INT NULL,
    [TicketId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [TransactionTypeId] INT NULL,
    [TroutD] INT NULL DEFAULT 0,
    [TxAmount] FLOAT NULL DEFAULT 0,
    [TxAuthNo] NVARCHAR(MAX) NULL,
    [TxLogId] INT NULL,
    [TxReference] NVARCHAR(MAX) NULL,
    [TxResult] NVARCHAR(MAX) NULL,
    [TxSeqNo] NVARCHAR(MAX) NULL,
    [UserId] INT NULL,
    [Void] BIT NULL DEFAULT 0,
    [XMLRequest] NVARCHAR(MAX) NULL,
    [XMLResponse] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[CreditCardTransactionTypes] (
    [CCTransactionTypeAbb] NVARCHAR(255) NULL,
    [CCTransactionTypeId] INT NOT NULL PRIMARY KEY,
    [CCTransactionType] INT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[CustomerAccounts] (
    [CustomerAccountId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DateCreated] DATETIME2(7) NULL,
    [MaximumValue] FLOAT NULL DEFAULT 0,
    [DateExpires] DATETIME2(7) NULL,
    [DisableReason] NVARCHAR(50) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [CardBarcode] NVARCHAR(100) NULL,
    [CardNumber] NVARCHAR(50) NULL,
    [CustomerId] INT NULL,
    [UserId] INT NULL,
    [CardSwipe] INT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [RequireSwipe] BIT NULL DEFAULT 0,
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[CustomerAccountTransactions] (
    [TransactionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CustomerAccountId] INT NULL,
    [CustomerId] INT NULL,
    [SaleAmount] FLOAT NULL DEFAULT 0,
    [DepositAmount] FLOAT NULL DEFAULT 0,
    [UserId] INT NULL,
    [TicketId] INT NULL,
    [TimeDateStamp] DATETIME2(7) NULL DEFAULT GETDATE(),
    [Void] BIT NULL DEFAULT 0,
    [VoidReason] NVARCHAR(50) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[CustomerDetails] (
    [CustomerDetailsId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CustomerId] INT NOT NULL DEFAULT 0,
    [DeliveryZoneId] INT NOT NULL DEFAULT 0,
    [LocationName] NVARCHAR(MAX) NULL,
    [StreetNumber] NVARCHAR(MAX) NULL,
    [Street] NVARCHAR(MAX) NULL,
    [Street2] NVARCHAR(MAX) NULL,
    [Street3] NVARCHAR(MAX) NULL,
    [City] NVARCHAR(MAX) NULL,
    [Region] NVARCHAR(MAX) NULL,
    [PostalCode] NVARCHAR(MAX) NULL,
    [Notes] NVARCHAR(MAX) NULL,
    [StoreId] NVARCHAR(MAX) NULL,
    [MerchantId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [Distance] NVARCHAR(20) NULL,
    [Duration] NVARCHAR(25) NULL,
    [Geocode] NVARCHAR(35) NULL
)
GO
CREATE TABLE [dbo].[Customers] (
    [CustomerId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AdditionalNotes] NVARCHAR(255) NULL,
    [LoyaltyCardId] NVARCHAR(MAX) NULL,
    [LoyaltyCardTrack] NVARCHAR(MAX) NULL,
    [TaxExempt] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [PhoneNumber] NVARCHAR(50) NULL,
    [PhoneNumberType] INT NULL DEFAULT 0,
    [IsBlocked] BIT NULL DEFAULT 0,
    [ReasonBlocked] NVARCHAR(MAX) NULL,
    [CustomerImage] VARBINARY(MAX) NULL,
    [SignatureImage] VARBINARY(MAX) NULL,
    [UserDefinedField1] NVARCHAR(MAX) NULL,
    [UserDefinedField2] NVARCHAR(MAX) NULL,
    [UserDefinedField3] NVARCHAR(MAX) NULL,
    [LastName] NVARCHAR(MAX) NULL,
    [FirstName] NVARCHAR(MAX) NULL,
    [Email] NVARCHAR(MAX) NULL,
    [SendOffers] BIT NULL DEFAULT 0,
    [AlternatePhone] NVARCHAR(MAX) NULL,
    [CustomerSince] DATETIME NOT NULL DEFAULT GETDATE(),
    [CustomerTypeId] INT NULL,
    [CustomerImageId] INT NULL DEFAULT 0,
    [SignatureImageId] INT NULL DEFAULT 0,
    [UserName] VARCHAR(100) NULL,
    [DeliveryZoneId] INT NULL,
    [Distance] NVARCHAR(255) NULL
)
GO
CREATE TABLE [dbo].[CustomerTypes] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[DatacapTransactionLog] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TicketId] INT NOT NULL DEFAULT 0,
    [TransactionType] NVARCHAR(MAX) NULL,
    [Approved] BIT NOT NULL DEFAULT 0,
    [XmlRequest] NVARCHAR(MAX) NULL,
    [XmlResponse] NVARCHAR(MAX) NULL,
    [PosStationId] INT NOT NULL DEFAULT 0,
    [UserId] INT NOT NULL DEFAULT 0,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [StoreId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[DataServiceReceiptPrinters] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PrinterId] INT NOT NULL DEFAULT 0,
    [PrinterName] NVARCHAR(MAX) NULL,
    [IsEnabled] BIT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[DBUpdateStatus] (
    [ForceUpdate] DATETIME NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [TerminalId] INT NULL
)
GO
CREATE TABLE [dbo].[DCDirectDevices] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SerialNumber] NVARCHAR(MAX) NULL,
    [Description] NVARCHAR(MAX) NULL,
    [IpAddress] NVARCHAR(MAX) NULL,
    [SecureDeviceId] NVARCHAR(MAX) NULL,
    [DeviceType] INT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[DebugLog] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StationId] INT NOT NULL DEFAULT 0,
    [Message] NVARCHAR(MAX) NULL,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[Deliveries] (
    [DeliveryId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TicketId] INT NULL,
    [TimeIn] DATETIME NULL,
    [TimeOut] DATETIME NULL,
    [UserId] INT NULL,
    [Archived] BIT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[DeliveryAppRegistrations] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DriverId] INT NOT NULL DEFAULT 0,
    [Code] INT NOT NULL DEFAULT 0,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[DeliveryAppTransfers] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StatusCode] INT NOT NULL DEFAULT 0,
    [Code] INT NOT NULL DEFAULT 0,
    [Driverid] INT NOT NULL DEFAULT 0,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [Json] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[DeliveryZones] (
    [DeliveryZoneId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonPosition] INT NULL DEFAULT 0,
    [ZoneName] NVARCHAR(50) NULL,
    [ZoneDescription] NVARCHAR(50) NULL,
    [ZoneCharge] FLOAT NULL DEFAULT 0,
    [TaxRateId] SMALLINT NULL,
    [Disable] BIT NULL DEFAULT 0,
    [FreeLimit] FLOAT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[DiscountAssignments] (
    [DiscountAssignmentId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Amount] FLOAT NULL DEFAULT 0,
    [FixedAmount] FLOAT NULL DEFAULT 0,
    [DiscountId] INT NULL,
    [IncludeModifiers] BIT NULL DEFAULT 0,
    [ItemId] INT NULL,
    [ItemType] INT NULL DEFAULT 0,
    [Mandatory] BIT NULL DEFAULT 0,
    [MenuType] INT NULL DEFAULT 0,
    [Qty] INT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[Discounts] (
    [DiscountId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DiscountName] NVARCHAR(50) NULL,
    [PrintText] NVARCHAR(50) NULL,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Automatic] BIT NULL DEFAULT 0,
    [SKU] NVARCHAR(50) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [Calculation] INT NULL DEFAULT 0,
    [Amount] FLOAT NULL DEFAULT 0,
    [PreTax] BIT NULL DEFAULT 0,
    [ExcludeBarItems] BIT NULL DEFAULT 0,
    [OrderMinimum] FLOAT NULL DEFAULT 0,
    [OrderTypeId] INT NULL,
    [IdenticalDiscountsPerTicket] INT NULL DEFAULT 0,
    [ItemsPerTicket] INT NULL DEFAULT 0,
    [AllowOtherDiscounts] BIT NULL DEFAULT 0,
    [MenuItemAssignment] BIT NULL DEFAULT 0,
    [PizzaSizeStyle] BIT NULL DEFAULT 0,
    [RequiredChoices] INT NULL DEFAULT 0,
    [StartDate] DATETIME2(7) NULL,
    [EndDate] DATETIME2(7) NULL,
    [RestrictTime] BIT NOT NULL DEFAULT 0,
    [StartTime] DATETIME2(7) NULL,
    [EndTime] DATETIME2(7) NULL,
    [Day1] BIT NULL DEFAULT 0,
    [Day2] BIT NULL DEFAULT 0,
    [Day3] BIT NULL DEFAULT 0,
    [Day4] BIT NULL DEFAULT 0,
    [Day5] BIT NULL DEFAULT 0,
    [Day6] BIT NULL DEFAULT 0,
    [Day7] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [Method] INT NULL DEFAULT 0,
    [OneTime] BIT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[DiscountsLog] (
    [DiscountLogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DiscountId] INT NULL,
    [TaxRateId] INT NULL,
    [TicketId] INT NULL,
    [TotalAmount] FLOAT NULL DEFAULT 0,
    [TotalItems] INT NULL DEFAULT 0,
    [UserId] INT NULL,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[DnImagePaths] (
    [dnImagePathId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ImagePathData] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[DrawerCounts] (
    [DrawerCountId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DrawerResetId] INT NULL,
    [TerminalId] INT NULL,
    [CashDrawerId] INT NULL,
    [UserId] INT NULL,
    [Status] NVARCHAR(255) NULL,
    [DrawerCountTypeId] INT NULL,
    [CountTotal] FLOAT NULL DEFAULT 0,
    [ReferenceNumber] INT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[DrawerResetLog] (
    [DrawerResetId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BusinessDayLogId] INT NULL,
    [TextReport] NVARCHAR(MAX) NULL,
    [UserId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [TerminalId] INT NULL,
    [CashDrawerId] INT NULL,
    [CashInDrawer] FLOAT NULL DEFAULT 0,
    [TicketCount] INT NULL DEFAULT 0,
    [OverShortAmount] FLOAT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[DriverDeposits] (
    [DriverDepositId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DrawerResetId] INT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0,
    [EndShift] BIT NULL DEFAULT 0,
    [Archived] BIT NULL DEFAULT 0,
    [CashDrawerId] INT NULL,
    [Amount] FLOAT NULL DEFAULT 0,
    [TerminalId] INT NULL,
    [UserId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [DrawerReset] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[EmailMessages] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TimeStamp] DATETIME NULL DEFAULT GETDATE(),
    [Subject] NVARCHAR(255) NULL,
    [Message] NVARCHAR(MAX) NULL,
    [Email] NVARCHAR(255) NULL,
    [SentBy] INT NULL DEFAULT 0,
    [IsSent] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[EmployeeActions] (
    [EmployeeActionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ActionDescription] VARCHAR(50) NULL,
    [ActionId] INT NULL,
    [AuditAlert] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[EmployeeActionsLog] (
    [EmployeeActionsLogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserId] INT NULL,
    [ActionId] INT NULL,
    [TicketId] INT NULL,
    [PosStationId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[EmployeeFingerprints] (
    [EmployeeFingerprintId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserId] INT NULL,
    [CreatedByUserId] INT NULL,
    [TimeDateStamp] DATETIME2(7) NULL DEFAULT GETDATE(),
    [FingerPosition] INT NULL DEFAULT 0,
    [XMLFingerprint] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[EndOfDayReports] (
    [MiniReportId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AutoPrintEndOfDay] BIT NULL DEFAULT 0,
    [ButtonImageId] INT NULL,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Disable] BIT NULL DEFAULT 0,
    [IsSynced] BIT NULL DEFAULT 0,
    [ReportId] INT NULL,
    [ReportName] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[EndShiftLog] (
    [EndShiftLogID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [ManagerID] INT NULL,
    [UserId] INT NULL,
    [IsDriver] BIT NULL DEFAULT 0,
    [TextReport] NVARCHAR(MAX) NULL,
    [Archived] BIT NULL DEFAULT 0,
    [TerminalId] INT NULL,
    [CashDrawerId] INT NULL,
    [DepositsOffset] FLOAT NULL DEFAULT 0,
    [DrawerReset] BIT NULL DEFAULT 0,
    [DrawerResetId] INT NULL
)
GO
CREATE TABLE [dbo].[EventPricing] (
    [EventId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EventName] NVARCHAR(200) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [MenuType] INT NULL DEFAULT 0,
    [AddAmount] FLOAT NULL DEFAULT 0,
    [FinishDateTime] DATETIME NULL,
    [SpecialType] INT NULL DEFAULT 0,
    [StartDateTime] DATETIME NULL,
    [ShowOnManagerScreen] BIT NULL DEFAULT 0,
    [DisableAtEndOfDay] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[ForeignCurrency] (
    [ForeignCurrencyId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ExchangeRate] FLOAT NULL DEFAULT 0,
    [Abbreviation] NVARCHAR(MAX) NULL,
    [CurrencyName] NVARCHAR(MAX) NULL,
    [Symbol] NVARCHAR(MAX) NULL,
    [Country] NVARCHAR(MAX) NULL,
    [ShowOnReceipt] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[ForeignLanguages] (
    [ForeignLanguageId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Language1] NVARCHAR(MAX) NULL,
    [Language10] NVARCHAR(MAX) NULL,
    [Language11] NVARCHAR(MAX) NULL,
    [Language12] NVARCHAR(MAX) NULL,
    [Language13] NVARCHAR(MAX) NULL,
    [Language14] NVARCHAR(MAX) NULL,
    [Language15] NVARCHAR(MAX) NULL,
    [Language16] NVARCHAR(MAX) NULL,
    [Language17] NVARCHAR(MAX) NULL,
    [Language18] NVARCHAR(MAX) NULL,
    [Language19] NVARCHAR(MAX) NULL,
    [Language2] NVARCHAR(MAX) NULL,
    [Language20] NVARCHAR(MAX) NULL,
    [Language21] NVARCHAR(MAX) NULL,
    [Language22] NVARCHAR(MAX) NULL,
    [Language23] NVARCHAR(MAX) NULL,
    [Language24] NVARCHAR(MAX) NULL,
    [Language25] NVARCHAR(MAX) NULL,
    [Language26] NVARCHAR(MAX) NULL,
    [Language3] NVARCHAR(MAX) NULL,
    [Language4] NVARCHAR(MAX) NULL,
    [Language5] NVARCHAR(MAX) NULL,
    [Language6] NVARCHAR(MAX) NULL,
    [Language7] NVARCHAR(MAX) NULL,
    [Language8] NVARCHAR(MAX) NULL,
    [Language9] NVARCHAR(MAX) NULL,
    [ScreenID] INT NULL,
    [EnglishText] NVARCHAR(255) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[GiftCards] (
    [GiftCardID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [GiftCardStripe] NVARCHAR(200) NULL,
    [UserId] INT NULL,
    [Disable] BIT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME2(7) NULL DEFAULT GETDATE(),
    [Expires] DATETIME2(7) NULL,
    [VoidBy] INT NULL DEFAULT 0,
    [PinNumber] INT NULL DEFAULT 0,
    [VoidReason] NVARCHAR(200) NULL,
    [GiftCardTypeID] INT NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[GiftCardServerLog] (
    [GiftCardServerLogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TimeDateStamp] SMALLDATETIME NULL DEFAULT GETDATE(),
    [OperatorID] INT NULL,
    [TranCode] NVARCHAR(50) NULL,
    [AcctNo] NVARCHAR(50) NULL,
    [RefNo] NVARCHAR(50) NULL,
    [InvNo] INT NULL DEFAULT 0,
    [SequenceNo] NVARCHAR(50) NULL,
    [AuthCode] NVARCHAR(50) NULL,
    [Amount] FLOAT NULL DEFAULT 0,
    [Balance] FLOAT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0,
    [Archived] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[GiftCardTransactions] (
    [TransactionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [GiftCardStripe] NVARCHAR(200) NULL,
    [UserId] INT NULL,
    [TimeDateStamp] DATETIME2(7) NULL DEFAULT GETDATE(),
    [SaleAmount] FLOAT NULL DEFAULT 0,
    [AddValueAmount] FLOAT NULL DEFAULT 0,
    [VoidReason] NVARCHAR(200) NULL,
    [TicketId] INT NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[HTMLTemplates] (
    [TemplateID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TemplateName] NVARCHAR(50) NULL,
    [Template] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[ImageCategories] (
    [ImageCategoryId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ImageCategory] NVARCHAR(50) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[Images] (
    [ImageId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ImageCategoryId] INT NULL,
    [Image] VARBINARY(MAX) NULL,
    [ImageName] NVARCHAR(250) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[Inventory] (
    [InventoryId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AisleId] INT NULL,
    [CarryOutOnly] BIT NULL DEFAULT 0,
    [CaseCost] FLOAT NULL DEFAULT 0,
    [CaseSKU] NVARCHAR(MAX) NULL,
    [CountTime] INT NULL DEFAULT 0,
    [CurrentQuantityActual] FLOAT NULL DEFAULT 0,
    [CurrentQuantityEstimate] FLOAT NULL DEFAULT 0,
    [Disable] BIT NULL DEFAULT 0,
    [InventoryCategoryId] INT NULL,
    [InventoryTypeId] INT NULL,
    [InventoryUnitId] INT NULL,
    [ItemName] NVARCHAR(MAX) NULL,
    [ItemNotes] NVARCHAR(MAX) NULL,
    [ItemsPerPack] INT NULL DEFAULT 0,
    [MaximumQuantity] FLOAT NULL DEFAULT 0,
    [PackSKU] NVARCHAR(MAX) NULL,
    [PacksPerCase] INT NULL DEFAULT 0,
    [QBCurrentDayUsage] FLOAT NULL DEFAULT 0,
    [ReorderLevel] FLOAT NULL DEFAULT 0,
    [RetailAisleId] INT NULL,
    [SecondarySupplierId] INT NULL,
    [SupplierId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [UnitSKU] NVARCHAR(MAX) NULL,
    [LastCount] DATETIME NULL
)
GO
CREATE TABLE [dbo].[InventoryAdjustLog] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryItemId] INT NULL,
    [Quantity] FLOAT NULL DEFAULT 0,
    [Cost] FLOAT NULL DEFAULT 0,
    [InventoryAdjustReasonId] INT NULL,
    [UserId] INT NULL,
    [TimeStamp] DATETIME NULL DEFAULT GETDATE(),
    [StoreId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[InventoryAdjustReasons] (
    [InventoryAdjustReasonId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryAdjustReason] NVARCHAR(50) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[InventoryAisles] (
    [AisleId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AisleName] NVARCHAR(50) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [BackRoom] BIT NULL DEFAULT 0,
    [SortOrder] INT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[InventoryAuditLog] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryItemId] INT NOT NULL DEFAULT 0,
    [Quantity] FLOAT NOT NULL DEFAULT 0,
    [TableName] NVARCHAR(MAX) NULL,
    [Application] NVARCHAR(MAX) NULL,
    [Method] NVARCHAR(MAX) NULL,
    [UserId] INT NOT NULL DEFAULT 0,
    [Notes] NVARCHAR(MAX) NULL,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [StoreId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[InventoryCategories] (
    [InventoryCategoryId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryCategory] NVARCHAR(50) NULL,
    [Markup] FLOAT NULL DEFAULT 0,
    [Disable] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[InventoryDailyTotals] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryItemId] INT NOT NULL DEFAULT 0,
    [Total] FLOAT NOT NULL DEFAULT 0,
    [EndOfDayId] INT NOT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [StoreId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [MerchantId] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[InventoryItemAssignments] (
    [MenuRecipeId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryId] INT NULL,
    [ItemId] INT NULL,
    [ItemTypeId] INT NULL,
    [Quantity] FLOAT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[InventoryReceived] (
    [InventoryReceivedId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryItemId] INT NULL,
    [QtyReceived] FLOAT NULL DEFAULT 0,
    [QtyRemaining] FLOAT NULL DEFAULT 0,
    [UnitCost] FLOAT NULL DEFAULT 0,
    [UserId] INT NULL,
    [SupplierId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [InvoiceNumber] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NULL DEFAULT 0,
    [Notes] NVARCHAR(MAX) NULL,
    [TotalCost] FLOAT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[InventoryUnits] (
    [InventoryUnitId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryUnit] NVARCHAR(50) NULL,
    [InventoryUnitAbbreviation] NVARCHAR(50) NULL,
    [PackDescription] NVARCHAR(20) NULL,
    [CaseDescription] NVARCHAR(20) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[InventoryUsage] (
    [InventoryUsageId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InventoryItemId] INT NULL,
    [TicketDetailsId] INT NULL,
    [QtyUsed] FLOAT NULL DEFAULT 0,
    [Cost] FLOAT NULL DEFAULT 0,
    [TimeStamp] DATETIME NULL DEFAULT GETDATE(),
    [UserId] INT NULL DEFAULT 0,
    [Archived] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[ItemTypes] (
    [ItemTypeId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ReportCaption] VARCHAR(50) NULL,
    [ItemTypeDescription] NVARCHAR(255) NULL,
    [ItemTypeParentCategoryId] INT NULL
)
GO
CREATE TABLE [dbo].[KeyboardMap] (
    [KeyboardMapId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EnglishText] NVARCHAR(1) NULL,
    [DisplayText] NVARCHAR(5) NULL
)
GO
CREATE TABLE [dbo].[LabelPrinterDeviceSettings] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LabelPrinterId] INT NULL,
    [PrinterName] NVARCHAR(255) NULL,
    [FriendlyName] NVARCHAR(255) NULL,
    [IsEnabled] BIT NULL DEFAULT 0,
    [FontName] NVARCHAR(50) NULL,
    [FontSize] INT NULL DEFAULT 0,
    [FontBold] BIT NULL DEFAULT 0,
    [Template] NVARCHAR(2000) NULL,
    [StoreId] NVARCHAR(36) NULL,
    [MerchantId] NVARCHAR(36) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[LabelPrintJobs] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Label] NVARCHAR(MAX) NULL,
    [LabelPrinterId] INT NOT NULL DEFAULT 0,
    [Count] INT NOT NULL DEFAULT 0,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [IsPrinted] BIT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [MerchantId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[Languages] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LanguageId] INT NULL,
    [MSLanguageCode] NVARCHAR(MAX) NULL,
    [CharacterSetId] INT NULL,
    [IsRightToLeft] BIT NULL DEFAULT 0,
    [LanguageName] NVARCHAR(MAX) NULL,
    [PrintCodePage] INT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[LocationSettingsBoolean] (
    [SettingID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SettingKey] NVARCHAR(200) NULL,
    [SettingValue] BIT NULL DEFAULT 0,
    [Description] NVARCHAR(200) NULL,
    [LocationSettingsTypeId] INT NULL,
    [HelpID] INT NULL,
    [IsSynced] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[LocationSettingsDate] (
    [SettingID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SettingKey] NVARCHAR(200) NULL,
    [SettingValue] DATETIME2(7) NULL,
    [Description] NVARCHAR(200) NULL,
    [LocationSettingsTypeId] INT NULL,
    [HelpID] INT NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[LocationSettingsNumeric] (
    [SettingID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SettingKey] NVARCHAR(200) NULL,
    [SettingValue] FLOAT NULL DEFAULT 0,
    [Description] NVARCHAR(200) NULL,
    [LocationSettingsTypeId] INT NULL,
    [HelpID] INT NULL,
    [IsSynced] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[LocationSettingsStrings] (
    [SettingID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SettingKey] NVARCHAR(200) NULL,
    [SettingValue] NVARCHAR(MAX) NULL,
    [Description] NVARCHAR(200) NULL,
    [LocationSettingsTypeId] INT NULL,
    [HelpID] INT NULL,
    [IsSynced] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[LocationSettingsTime] (
    [SettingID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SettingKey] NVARCHAR(200) NULL,
    [SettingValue] TIME(7) NULL,
    [Description] NVARCHAR(200) NULL,
    [LocationSettingsTypeId] INT NULL,
    [HelpID] INT NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[LocationSettingsTypes] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LocationSettingsTypeId] INT NOT NULL DEFAULT 0,
    [SettingTypeDesc] NVARCHAR(MAX) NULL,
    [ParentCategoryId] INT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[LoyaltyCardPointsLog] (
    [LoyaltyCardPointsLogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO
CREATE TABLE [dbo].[LoyaltyCardTransactions] (
    [LoyaltyCardTransactionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LoyaltyCardId] INT NULL,
    [TicketId] INT NULL,
    [Amount] FLOAT NULL DEFAULT 0,
    [UserId] INT NULL,
    [TerminalId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [Void] BIT NULL DEFAULT 0,
    [VoidByUserId] INT NULL,
    [Archived] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[MenuCategories] (
    [MenuCategoryId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [MenuCategoryName] NVARCHAR(50) NULL,
    [MenuTypeId] INT NULL,
    [WebDescription] NVARCHAR(255) NULL,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Visibility] INT NULL DEFAULT 0,
    [Availability] INT NULL DEFAULT 0,
    [IsRetail] BIT NULL DEFAULT 0,
    [AlwaysShowBarModifiers] BIT NULL DEFAULT 0,
    [VisibleColumns] INT NULL DEFAULT 0,
    [VisibleRows] INT NULL DEFAULT 0,
    [MinimumAgeVerification] INT NULL DEFAULT 0,
    [Markup] FLOAT NULL DEFAULT 0,
    [TaxRateId] INT NULL,
    [ExcludeFromSpecialPricing] BIT NULL DEFAULT 0,
    [ExcludeFromEventPricing] BIT NULL DEFAULT 0,
    [TakeoutNonTaxable] BIT NULL DEFAULT 0,
    [TimeOn] DATETIME2(7) NULL,
    [TimeOff] DATETIME2(7) NULL,
    [Day1] BIT NULL DEFAULT 0,
    [Day2] BIT NULL DEFAULT 0,
    [Day3] BIT NULL DEFAULT 0,
    [Day4] BIT NULL DEFAULT 0,
    [Day5] BIT NULL DEFAULT 0,
    [Day6] BIT NULL DEFAULT 0,
    [Day7] BIT NULL DEFAULT 0,
    [Upcharge1] BIT NULL DEFAULT 0,
    [Upcharge1Desc] NVARCHAR(50) NULL,
    [Upcharge1Prefix] NVARCHAR(50) NULL,
    [Upcharge1Suffix] NVARCHAR(50) NULL,
    [Upcharge1Inventory] FLOAT NULL DEFAULT 0,
    [Upcharge2] BIT NULL DEFAULT 0,
    [Upcharge2Desc] NVARCHAR(50) NULL,
    [Upcharge2Prefix] NVARCHAR(50) NULL,
    [Upcharge2Suffix] NVARCHAR(50) NULL,
    [Upcharge2Inventory] FLOAT NULL DEFAULT 0,
    [Upcharge3] BIT NULL DEFAULT 0,
    [Upcharge3Desc] NVARCHAR(50) NULL,
    [Upcharge3Prefix] NVARCHAR(50) NULL,
    [Upcharge3Suffix] NVARCHAR(50) NULL,
    [Upcharge3Inventory] FLOAT NULL DEFAULT 0,
    [Upcharge4] BIT NULL DEFAULT 0,
    [Upcharge4Desc] NVARCHAR(50) NULL,
    [Upcharge4Prefix] NVARCHAR(50) NULL,
    [Upcharge4Suffix] NVARCHAR(50) NULL,
    [Upcharge4Inventory] FLOAT NULL DEFAULT 0,
    [Upcharge5] BIT NULL DEFAULT 0,
    [Upcharge5Desc] NVARCHAR(50) NULL,
    [Upcharge5Prefix] NVARCHAR(50) NULL,
    [Upcharge5Suffix] NVARCHAR(50) NULL,
    [Upcharge5Inventory] FLOAT NULL DEFAULT 0,
    [Upcharge6] BIT NULL DEFAULT 0,
    [Upcharge6Desc] NVARCHAR(50) NULL,
    [Upcharge6Prefix] NVARCHAR(50) NULL,
    [Upcharge6Suffix] NVARCHAR(50) NULL,
    [Upcharge6Inventory] FLOAT NULL DEFAULT 0,
    [MenuId] INT NULL,
    [ButtonImageId] INT NULL,
    [dnButtonBackground] NVARCHAR(50) NULL,
    [dnButtonImagePathFill] NVARCHAR(50) NULL,
    [dnButtonForeground] NVARCHAR(50) NULL,
    [dnImageType] INT NULL DEFAULT 0,
    [dnImagePathId] INT NULL,
    [BitmapImage] VARBINARY(MAX) NULL,
    [VectorImage] NVARCHAR(MAX) NULL,
    [Language2] NVARCHAR(50) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[MenuComboDefinitions] (
    [MenuComboDefinitionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO
CREATE TABLE [dbo].[MenuComboMap] (
    [MenuComboMapId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO
CREATE TABLE [dbo].[MenuItemCounters] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ItemId] INT NOT NULL DEFAULT 0,
    [StartQuantity] INT NOT NULL DEFAULT 0,
    [CurrentQuantity] INT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[MenuOptionalAssignments] (
    [MenuOptionalMapId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RegularItemId] INT NULL,
    [OptionalGroupId] INT NULL,
    [SortOrder] INT NULL DEFAULT 0,
    [Mandatory] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[Messages] (
    [MessageId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [SenderId] INT NULL,
    [RecipientId] INT NULL,
    [MessageSubject] NVARCHAR(255) NULL,
    [MessageText] NVARCHAR(MAX) NULL,
    [MessageRead] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[MobileAppSettings] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [MerchantId] NVARCHAR(MAX) NULL,
    [StoreId] NVARCHAR(MAX) NULL,
    [StoreName] NVARCHAR(MAX) NULL,
    [Address] NVARCHAR(MAX) NULL,
    [Address2] NVARCHAR(MAX) NULL,
    [Phone] NVARCHAR(MAX) NULL,
    [Email] NVARCHAR(MAX) NULL,
    [MobilePhone] NVARCHAR(MAX) NULL,
    [PrimaryColor] NVARCHAR(MAX) NULL,
    [PrimaryColorText] NVARCHAR(MAX) NULL,
    [SecondaryColor] NVARCHAR(MAX) NULL,
    [SecondaryColorText] NVARCHAR(MAX) NULL,
    [LogoImage] VARBINARY(MAX) NULL,
    [AppIcon] VARBINARY(MAX) NULL,
    [HomePageIntroText] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[NoSaleLog] (
    [NoSaleLogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserId] INT NULL,
    [NoSaleReasonId] INT NULL,
    [PosStationId] INT NULL,
    [CashDrawerId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[NoSaleReasons] (
    [NoSaleReasonId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [NoSaleReason] NVARCHAR(100) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[OptionalGroups] (
    [OptionalGroupId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [OptionalGroupDescription] NVARCHAR(50) NULL,
    [Exclusive] BIT NULL DEFAULT 0,
    [IngredientsIncluded] INT NULL DEFAULT 0,
    [IngredientsPrefix] NVARCHAR(10) NULL,
    [MaximumAllowed] FLOAT NULL DEFAULT 0,
    [PreventDuplicateModifierLevels] FLOAT NULL DEFAULT 0,
    [Disable] BIT NULL DEFAULT 0,
    [Markup] FLOAT NULL DEFAULT 0,
    [OptionalLevel1] INT NULL DEFAULT 0,
    [OptionalLevel2] INT NULL DEFAULT 0,
    [OptionalLevel3] INT NULL DEFAULT 0,
    [OptionalLevel4] INT NULL DEFAULT 0,
    [OptionalLevel5] INT NULL DEFAULT 0,
    [OptionalType] INT NULL DEFAULT 0,
    [Language2] NVARCHAR(50) NULL,
    [dnBackground] NVARCHAR(50) NULL,
    [dnForeground] NVARCHAR(50) NULL,
    [Rows] INT NULL DEFAULT 0,
    [Columns] INT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[OptionalLevels] (
    [OptionalLevelId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonCaption] NVARCHAR(50) NULL,
    [Language2] NVARCHAR(50) NULL,
    [PrepText] NVARCHAR(50) NULL,
    [PrepTextLangauge2] NVARCHAR(50) NULL,
    [QuantityMultiplier] FLOAT NULL DEFAULT 0,
    [Visibility] INT NULL DEFAULT 0,
    [ButtonImageId] INT NULL,
    [RecipeImageId] INT NULL,
    [dnButtonBackground] NVARCHAR(50) NULL,
    [dnButtonImagePathFill] NVARCHAR(50) NULL,
    [dnButtonForeground] NVARCHAR(50) NULL,
    [dnImageType] INT NULL DEFAULT 0,
    [dnImagePathId] INT NULL,
    [BitmapImage] VARBINARY(MAX) NULL,
    [VectorImage] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[Optionals] (
    [OptionalId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [OptionalGroupId] INT NULL,
    [OptionalName] NVARCHAR(50) NOT NULL DEFAULT '',
    [Language2] NVARCHAR(50) NULL,
    [PrepText] NVARCHAR(50) NULL,
    [PrepTextLanguage2] NVARCHAR(50) NULL,
    [Visibility] INT NULL DEFAULT 0,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Price] FLOAT NULL DEFAULT 0,
    [PriceLevel1] FLOAT NULL DEFAULT 0,
    [PriceLevel2] FLOAT NULL DEFAULT 0,
    [PriceLevel3] FLOAT NULL DEFAULT 0,
    [PriceLevel4] FLOAT NULL DEFAULT 0,
    [PriceLevel5] FLOAT NULL DEFAULT 0,
    [RevenueCenterId] INT NULL,
    [ERPID] NVARCHAR(32) NULL,
    [OptionalType] INT NULL DEFAULT 0,
    [StoreOnly] BIT NULL DEFAULT 0,
    [WebOnly] BIT NULL DEFAULT 0,
    [ButtonImageId] INT NULL,
    [RecipeImageId] INT NULL,
    [dnButtonBackground] NVARCHAR(50) NULL,
    [dnButtonImagePathFill] NVARCHAR(50) NULL,
    [dnButtonForeground] NVARCHAR(50) NULL,
    [dnImageType] INT NULL DEFAULT 0,
    [dnImagePathId] INT NULL,
    [BitmapImage] VARBINARY(MAX) NULL,
    [VectorImage] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[OrderEventDefinitions] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [OrderStatusId] INT NOT NULL DEFAULT 0,
    [Description] NVARCHAR(MAX) NULL,
    [Color] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[OrderEvents] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TicketId] INT NOT NULL DEFAULT 0,
    [OrderStatusId] INT NOT NULL DEFAULT 0,
    [UserId] INT NOT NULL DEFAULT 0,
    [Notes] NVARCHAR(MAX) NULL,
    [TimeDateStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[OrderNotes] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TicketId] INT NOT NULL DEFAULT 0,
    [Note] NVARCHAR(MAX) NULL,
    [PrinterId] INT NOT NULL DEFAULT 0,
    [DateTimeStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [IsDeleted] BIT NULL DEFAULT 0,
    [IsReceived] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[OrderStatusUpdates] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CallCenterTicketId] INT NOT NULL DEFAULT 0,
    [PosOrderId] INT NOT NULL DEFAULT 0,
    [OrderStatusId] INT NOT NULL DEFAULT 0,
    [DateTime] DATETIME NOT NULL DEFAULT GETDATE(),
    [StoreId] NVARCHAR(MAX) NULL,
    [Note] NVARCHAR(MAX) NULL,
    [UserName] NVARCHAR(MAX) NULL,
    [CustomerInfo] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [MerchantId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[OrderTypes] (
    [OrderTypeId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [OrderType] NVARCHAR(50) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [ButtonPosition] INT NULL DEFAULT 0,
    [ChargeTakeoutContainers] BIT NULL DEFAULT 0,
    [DefaultMenuCategoryId] INT NULL,
    [PrintSuggestedGratuities] BIT NULL DEFAULT 0,
    [RewardsPrompt] BIT NULL DEFAULT 0,
    [LoyaltyCardPrompt] BIT NULL DEFAULT 0,
    [SurchargeText] NVARCHAR(50) NULL,
    [SurchargeType] INT NULL DEFAULT 0,
    [SurchargeAmount] FLOAT NULL DEFAULT 0,
    [SurchargeTaxRateId] INT NOT NULL DEFAULT 0,
    [MandatoryGratuity] BIT NULL DEFAULT 0,
    [MinimumGuestsForGratuity] INT NULL DEFAULT 0,
    [GratuityAmount] FLOAT NULL DEFAULT 0,
    [IncludeTaxInGratuityCalculation] BIT NULL DEFAULT 0,
    [ExcludeDiscountFromMandatoryGratuity] BIT NULL DEFAULT 0,
    [AutoPrintReceipt] BIT NULL DEFAULT 0,
    [PrintLargeTicketIdAtBottom] BIT NULL DEFAULT 0,
    [PrintLabels] BIT NULL DEFAULT 0,
    [ForceBeverageSelection] BIT NULL DEFAULT 0,
    [UseExactChangeForCash] BIT NULL DEFAULT 0,
    [StayOnOrderEntryScreen] BIT NULL DEFAULT 0,
    [ShowMenuItems] BIT NULL DEFAULT 1,
    [ShowRooms] BIT NULL DEFAULT 0,
    [GuestAssignmentEnabled] BIT NULL DEFAULT 0,
    [ShowGuestSelect] BIT NULL DEFAULT 0,
    [ShowCustomerInfo] BIT NULL DEFAULT 0,
    [ShowDeliveryZones] BIT NULL DEFAULT 0,
    [ShowPhoneNumber] BIT NULL DEFAULT 0,
    [QSCustomerNamePrompt] BIT NULL DEFAULT 0,
    [BarMenuTaxIncluded] BIT NULL DEFAULT 0,
    [NonTaxable] BIT NULL DEFAULT 0,
    [RemoteDisplayColor] NVARCHAR(MAX) NULL,
    [RemoteDisplayTextColor] NVARCHAR(MAX) NULL,
    [IncludeInMinimumTipDeclaration] BIT NULL DEFAULT 0,
    [CallCenterEnabled] BIT NULL DEFAULT 0,
    [PrintBlockLettersTop] BIT NULL DEFAULT 0,
    [PrintBlockLettersBottom] BIT NULL DEFAULT 0,
    [PrintBlockLettersRemoteTop] BIT NULL DEFAULT 0,
    [PrintBlockLettersRemoteBottom] BIT NULL DEFAULT 0,
    [PrintTicketItemCount] BIT NULL DEFAULT 0,
    [SRMCounterMode] BIT NULL DEFAULT 0,
    [ButtonImageId] INT NULL,
    [StartupCategories] INT NULL DEFAULT 0,
    [TaxInclusive] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[PaidOutReasons] (
    [PaidOutReasonId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonPosition] INT NULL DEFAULT 0,
    [IsSynced] BIT NULL DEFAULT 0,
    [PaidOutReason] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[PaidOutTransactions] (
    [PaidOutId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Archived] BIT NULL DEFAULT 0,
    [CashDrawerId] INT NULL,
    [DrawerReset] BIT NULL DEFAULT 0,
    [DrawerResetId] INT NULL DEFAULT 0,
    [IsSynced] BIT NULL DEFAULT 0,
    [Notes] NVARCHAR(MAX) NULL,
    [PaidOutAmount] FLOAT NULL DEFAULT 0,
    [PaidOutReasonId] INT NULL,
    [PaidOutVendorId] INT NULL,
    [TerminalId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [UserId] INT NULL,
    [Void] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[PaidOutVendors] (
    [PaidOutVendorId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonPosition] INT NULL DEFAULT 0,
    [PaidOutVendor] NVARCHAR(50) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[PayRates] (
    [PayRateId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO
CREATE TABLE [dbo].[PermissionMapping] (
    [PermissionMapId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Salary] FLOAT NULL DEFAULT 0,
    [BasePay] FLOAT NULL DEFAULT 0,
    [DefaultPermission] BIT NULL DEFAULT 0,
    [PayType] INT NULL DEFAULT 0,
    [PermissionId] INT NULL,
    [UserId] INT NULL
)
GO
CREATE TABLE [dbo].[PermissionOverridesLog] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PosStationId] INT NOT NULL DEFAULT 0,
    [PermissionName] NVARCHAR(MAX) NULL,
    [UserId] INT NOT NULL DEFAULT 0,
    [OverrideUserId] INT NOT NULL DEFAULT 0,
    [IsGranted] BIT NOT NULL DEFAULT 0,
    [Archived] BIT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[Permissions] (
    [PermissionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AllowCashSale] BIT NULL DEFAULT 0,
    [AllowSettle] BIT NULL DEFAULT 0,
    [Permission] NVARCHAR(MAX) NULL,
    [ThirdPartyId] NVARCHAR(MAX) NULL,
    [AllowCallCenterMessages] BIT NULL DEFAULT 0,
    [AllowCashDrawerOpen] BIT NULL DEFAULT 0,
    [AllowComp] BIT NULL DEFAULT 0,
    [AllowCreditCardAdjust] BIT NULL DEFAULT 0,
    [AllowCreditCardOtherUsers] BIT NULL DEFAULT 0,
    [AllowCreditCardSale] BIT NULL DEFAULT 0,
    [AllowCrossEdit] BIT NULL DEFAULT 0,
    [AllowCustomPaymentMethod] BIT NULL DEFAULT 0,
    [AllowDiscounts] BIT NULL DEFAULT 0,
    [AllowGiftCards] BIT NULL DEFAULT 0,
    [AllowHold] BIT NULL DEFAULT 0,
    [AllowHouseAccounts] BIT NULL DEFAULT 0,
    [AllowInventoryCount] BIT NULL DEFAULT 0,
    [AllowInventoryReceive] BIT NULL DEFAULT 0,
    [AllowInventoryShrinkage] BIT NULL DEFAULT 0,
    [AllowManualDiscounts] BIT NULL DEFAULT 0,
    [AllowMiscItems] BIT NULL DEFAULT 0,
    [AllowMobileDeviceSettings] BIT NULL DEFAULT 0,
    [AllowNoSale] BIT NULL DEFAULT 0,
    [AllowOverride] BIT NULL DEFAULT 0,
    [AllowPayouts] BIT NULL DEFAULT 0,
    [AllowRefund] BIT NULL DEFAULT 0,
    [AllowRemoveItems] BIT NULL DEFAULT 0,
    [AllowRoomCharge] BIT NULL DEFAULT 0,
    [AllowTableManagement] BIT NULL DEFAULT 0,
    [AllowTicketTransfer] BIT NULL DEFAULT 0,
    [AllowTimeClock] BIT NULL DEFAULT 0,
    [AllowTransactionVoid] BIT NULL DEFAULT 0,
    [AllowUberEats] BIT NULL DEFAULT 0,
    [AllowViewManagerScreenTotals] BIT NULL DEFAULT 0,
    [AllowVoidSlip] BIT NULL DEFAULT 0,
    [AllowWeightChange] BIT NULL DEFAULT 0,
    [DisplaySettledOrders] BIT NULL DEFAULT 0,
    [ManagerResetDrawer] BIT NULL DEFAULT 0,
    [OrderEntryScreenCashButton] BIT NULL DEFAULT 0,
    [OrderEntryScreenGratuityButton] BIT NULL DEFAULT 0,
    [TimeClockOnly] BIT NULL DEFAULT 0,
    [DefaultOrderTypeId] INT NULL,
    [AllowBackOffice] BIT NULL DEFAULT 0,
    [AllowManager] BIT NULL DEFAULT 0,
    [AllowMessages] BIT NULL DEFAULT 0,
    [AllowBackOfficeCloud] BIT NULL DEFAULT 0,
    [AllowBackOfficeDelete] BIT NULL DEFAULT 0,
    [AllowBackOfficeEmployeeEditor] BIT NULL DEFAULT 0,
    [AllowBackOfficePermissionEditor] BIT NULL DEFAULT 0,
    [AllowBackOfficeVoid] BIT NULL DEFAULT 0,
    [AllowBarTabOverride] BIT NULL DEFAULT 0,
    [AllowChangeDrawerStartAmount] BIT NULL DEFAULT 0,
    [AllowChangeOrderType] BIT NULL DEFAULT 0,
    [AllowCreditCardBatch] BIT NULL DEFAULT 1,
    [AllowCreditCardRefund] BIT NULL DEFAULT 1,
    [AllowCreditCardSettings] BIT NULL DEFAULT 1,
    [AllowCreditCardTip] BIT NULL DEFAULT 1,
    [AllowCreditCardTipAdjust] BIT NULL DEFAULT 1,
    [AllowCreditCardVoid] BIT NULL DEFAULT 1,
    [AllowCustomerUnblock] BIT NULL DEFAULT 0,
    [AllowEditCustomer] BIT NULL DEFAULT 0,
    [AllowGiftCardActivate] BIT NULL DEFAULT 1,
    [AllowGiftCardAddValue] BIT NULL DEFAULT 1,
    [AllowGiftCardCashOut] BIT NULL DEFAULT 1,
    [AllowGiftCardDeactivate] BIT NULL DEFAULT 1,
    [AllowInventorySettings] BIT NULL DEFAULT 0,
    [AllowLineItemDiscount] BIT NULL DEFAULT 1,
    [AllowManualWeightEntry] BIT NULL DEFAULT 0,
    [AllowPrepReprint] BIT NULL DEFAULT 0,
    [AllowSms] BIT NULL DEFAULT 0,
    [DisplayArchivedOrders] BIT NULL DEFAULT 0,
    [DisplayOnTransferList] BIT NULL DEFAULT 0,
    [ManagerBanking] BIT NULL DEFAULT 0,
    [ManagerCashDrops] BIT NULL DEFAULT 0,
    [ManagerEndOfDay] BIT NULL DEFAULT 0,
    [ManagerOrders] BIT NULL DEFAULT 0,
    [ManagerReports] BIT NULL DEFAULT 0,
    [ManagerShutDown] BIT NULL DEFAULT 0,
    [ManagerSystem] BIT NULL DEFAULT 0,
    [ShowBackOfficeStartScreen] BIT NULL DEFAULT 1,
    [SeatingChartDesigner] INT NULL DEFAULT 0,
    [ColorCode] NVARCHAR(25) NULL,
    [Disable] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[PMSTransactions] (
    [PMSTransactionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Archived] BIT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[PrepPrinterDeviceSettings] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PrepPrinterId] INT NOT NULL DEFAULT 0,
    [IsEnabled] BIT NOT NULL DEFAULT 0,
    [PrinterName] NVARCHAR(MAX) NULL,
    [FriendlyName] NVARCHAR(MAX) NULL,
    [PrinterType] INT NOT NULL DEFAULT 0,
    [FontSize] INT NOT NULL DEFAULT 0,
    [CodePage] INT NOT NULL DEFAULT 0,
    [SeparateLineFeedCutCommand] BIT NOT NULL DEFAULT 0,
    [LineFeedCutCommand] NVARCHAR(MAX) NULL,
    [PostPrintCommand] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [MerchantId] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[PrepTicketLog] (
    [PrepTicketId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TicketId] INT NULL,
    [PrepText] NVARCHAR(MAX) NULL,
    [PrepPrinterId] INT NULL DEFAULT 1,
    [ReprintCount] INT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[PrepTickets] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TimeDateStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [TicketId] INT NOT NULL DEFAULT 0,
    [PrepPrinterId] INT NOT NULL DEFAULT 0,
    [PrepText] NVARCHAR(MAX) NULL,
    [IsPrinted] BIT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [MerchantId] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[PriceRules] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] NVARCHAR(MAX) NULL,
    [ItemId] INT NOT NULL DEFAULT 0,
    [ItemTypeId] INT NOT NULL DEFAULT 0,
    [Price] FLOAT NOT NULL DEFAULT 0,
    [PriceMethod] INT NOT NULL DEFAULT 0,
    [Priority] INT NOT NULL DEFAULT 0,
    [IsEnabled] BIT NOT NULL DEFAULT 0,
    [LoyaltyCardRequired] BIT NOT NULL DEFAULT 0,
    [OrderTypeId] INT NOT NULL DEFAULT 0,
    [CustomerTypeId] INT NOT NULL DEFAULT 0,
    [MinimumOrderTotal] FLOAT NOT NULL DEFAULT 0,
    [DateRestrictions] BIT NOT NULL DEFAULT 0,
    [TimeRestrictions] BIT NOT NULL DEFAULT 0,
    [StartDate] DATETIME NOT NULL DEFAULT GETDATE(),
    [EndDate] DATETIME NOT NULL DEFAULT GETDATE(),
    [StartTime] DATETIME NOT NULL DEFAULT GETDATE(),
    [EndTime] DATETIME NOT NULL DEFAULT GETDATE(),
    [Day0] BIT NOT NULL DEFAULT 0,
    [Day1] BIT NOT NULL DEFAULT 0,
    [Day2] BIT NOT NULL DEFAULT 0,
    [Day3] BIT NOT NULL DEFAULT 0,
    [Day4] BIT NOT NULL DEFAULT 0,
    [Day5] BIT NOT NULL DEFAULT 0,
    [Day6] BIT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [ExcludeUpcharges] BIT NOT NULL DEFAULT 0,
    [PosStationId] INT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[QBUpdateLog] (
    [QBUpdateLogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UpdateType] INT NULL DEFAULT 0,
    [BusinessDayStart] DATETIME NULL,
    [BusinessDayEnd] DATETIME NULL,
    [QBReceiptId] INT NULL,
    [StatusCode] INT NULL DEFAULT 0,
    [StatusDescription] NVARCHAR(200) NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [TxnId] NVARCHAR(50) NULL
)
GO
CREATE TABLE [dbo].[QuickBooksSalesReceipts] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SalesReceiptId] INT NOT NULL DEFAULT 0,
    [Log] NVARCHAR(MAX) NULL,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[ReceiptTemplates] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] NVARCHAR(MAX) NULL,
    [Template] NVARCHAR(MAX) NULL,
    [OrderItems] NVARCHAR(MAX) NULL,
    [Payments] NVARCHAR(MAX) NULL,
    [DiscountDetails] NVARCHAR(MAX) NULL,
    [IsDefault] BIT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[RefundReasons] (
    [RefundReasonId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Disabled] BIT NULL DEFAULT 0,
    [IsSynced] BIT NULL DEFAULT 0,
    [RefundReason] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [ButtonPosition] INT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[Refunds] (
    [RefundId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Archived] BIT NULL DEFAULT 0,
    [CashDrawerId] INT NULL,
    [DrawerReset] BIT NULL DEFAULT 0,
    [DrawerResetId] INT NULL DEFAULT 0,
    [IsSynced] BIT NULL DEFAULT 0,
    [PaymentTypeId] INT NULL,
    [RefundAmount] FLOAT NULL DEFAULT 0,
    [RefundReasonId] INT NULL,
    [RefundType] INT NULL DEFAULT 0,
    [TerminalId] INT NULL,
    [TicketId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [UserId] INT NULL,
    [Void] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[RegularMenu] (
    [RegularItemId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ItemName] NVARCHAR(255) NOT NULL DEFAULT '',
    [Language2] NVARCHAR(50) NULL,
    [MenuCategoryId] INT NULL,
    [RetailFavorite] BIT NULL DEFAULT 0,
    [PrepText] NVARCHAR(50) NULL,
    [PrepTextLanguage2] NVARCHAR(50) NULL,
    [Visibility] INT NULL DEFAULT 0,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Availability] INT NULL DEFAULT 0,
    [Price] FLOAT NULL DEFAULT 0,
    [TaxRateId] INT NOT NULL DEFAULT 0,
    [ContainerCharge] FLOAT NULL DEFAULT 0,
    [Deposit] FLOAT NULL DEFAULT 0,
    [SKU] NVARCHAR(50) NULL,
    [TimeBased] BIT NULL DEFAULT 0,
    [TimeInterval] INT NULL DEFAULT 0,
    [BonusPrice] FLOAT NULL DEFAULT 0,
    [PLU] INT NULL DEFAULT 0,
    [PriceByWeight] BIT NULL DEFAULT 0,
    [PriceByWeightMultiplier] FLOAT NULL DEFAULT 0,
    [PriceByWeightSuffix] NVARCHAR(50) NULL,
    [ExcludeFromSpecialPricing] BIT NULL DEFAULT 0,
    [ExcludeFromEventPricing] BIT NULL DEFAULT 0,
    [ExcludeFromDiscounts] BIT NULL DEFAULT 0,
    [ExcludeFromCombos] BIT NULL DEFAULT 0,
    [OrderTypeId] INT NULL,
    [WebDescription] NVARCHAR(255) NULL,
    [AdditionalPrepTime] NVARCHAR(50) NULL,
    [FoodStampable] BIT NULL DEFAULT 0,
    [VerifyAge] BIT NULL DEFAULT 0,
    [Prep1] BIT NULL DEFAULT 0,
    [Prep2] BIT NULL DEFAULT 0,
    [Prep3] BIT NULL DEFAULT 0,
    [Prep4] BIT NULL DEFAULT 0,
    [Prep5] BIT NULL DEFAULT 0,
    [Prep6] BIT NULL DEFAULT 0,
    [Prep7] BIT NULL DEFAULT 0,
    [Prep8] BIT NULL DEFAULT 0,
    [Prep9] BIT NULL DEFAULT 0,
    [Prep10] BIT NULL DEFAULT 0,
    [Prep11] BIT NULL DEFAULT 0,
    [Prep12] BIT NULL DEFAULT 0,
    [Label1] BIT NULL DEFAULT 0,
    [Label2] BIT NULL DEFAULT 0,
    [Label3] BIT NULL DEFAULT 0,
    [Label4] BIT NULL DEFAULT 0,
    [Label5] BIT NULL DEFAULT 0,
    [TimeOn] DATETIME2(7) NULL,
    [TimeOff] DATETIME2(7) NULL,
    [RestrictDays] BIT NULL DEFAULT 0,
    [Day1] BIT NULL DEFAULT 0,
    [Day2] BIT NULL DEFAULT 0,
    [Day3] BIT NULL DEFAULT 0,
    [Day4] BIT NULL DEFAULT 0,
    [Day5] BIT NULL DEFAULT 0,
    [Day6] BIT NULL DEFAULT 0,
    [Day7] BIT NULL DEFAULT 0,
    [RevenueCenterId] INT NULL,
    [ERPID] NVARCHAR(32) NULL,
    [ButtonImageId] INT NULL,
    [RecipeImageId] INT NULL,
    [LoyaltyPointValue] INT NULL DEFAULT 0,
    [LoyaltyPointRedemption] INT NULL DEFAULT 0,
    [WebImageId] INT NULL,
    [dnButtonBackground] NVARCHAR(50) NULL,
    [dnButtonImagePathFill] NVARCHAR(50) NULL,
    [dnButtonForeground] NVARCHAR(50) NULL,
    [dnImageType] INT NULL DEFAULT 0,
    [dnImagePathId] INT NULL,
    [ModifierGroupsVisibleRows] INT NULL DEFAULT 0,
    [WebPrice] FLOAT NULL DEFAULT 0,
    [BitmapImage] VARBINARY(MAX) NULL,
    [VectorImage] NVARCHAR(MAX) NULL,
    [WebImage] VARBINARY(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [ItemDescription] NVARCHAR(255) NULL,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[RegularMenuSpecials] (
    [SpecialPriceId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RegularItemId] INT NULL,
    [SpecialType] INT NULL DEFAULT 0,
    [MenuCategoryId] INT NULL,
    [StartTime] DATETIME2(7) NULL,
    [EndTime] DATETIME2(7) NULL,
    [DayOfWeek] INT NULL DEFAULT 0,
    [PriceMethod] INT NOT NULL DEFAULT 0,
    [Price] FLOAT NULL DEFAULT 0,
    [ApplyDiscountOptionals] BIT NULL DEFAULT 0,
    [Disable] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[RemoteDisplayLog] (
    [RemoteDisplayLogId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RemoteDisplayId] INT NULL,
    [TicketId] INT NULL,
    [isOptional] BIT NULL DEFAULT 0,
    [Quantity] INT NULL DEFAULT 0,
    [ItemName] NVARCHAR(20) NULL,
    [Price] FLOAT NULL DEFAULT 0,
    [isBumped] BIT NULL DEFAULT 0,
    [isDeleted] BIT NULL DEFAULT 0,
    [ItemId] INT NULL,
    [ItemTypeId] INT NULL,
    [SendDateTime] DATETIME NULL,
    [GuestId] INT NULL,
    [OrderTypeId] INT NULL,
    [TicketDetailsId] INT NULL,
    [BumpedDateTime] DATETIME NULL,
    [OrderInstruction] NVARCHAR(20) NULL,
    [CustomerName] NVARCHAR(20) NULL,
    [PhoneNumber] NVARCHAR(20) NULL,
    [Id] INT NULL
)
GO
CREATE TABLE [dbo].[RemovedItemReasons] (
    [RemovedItemReasonId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Disabled] BIT NULL DEFAULT 0,
    [RemovedItemReason] NVARCHAR(MAX) NULL,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[ReportDefinitions] (
    [ReportDefinitionID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonText] NVARCHAR(50) NULL,
    [IsEnabled] BIT NULL DEFAULT 0,
    [ImageId] INT NULL,
    [ReportDefinition] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[Reservations] (
    [ReservationId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ReservationType] INT NOT NULL DEFAULT 0,
    [FirstName] NVARCHAR(MAX) NULL,
    [LastName] NVARCHAR(MAX) NULL,
    [CustomerId] INT NOT NULL DEFAULT 0,
    [Guests] INT NOT NULL DEFAULT 0,
    [Adults] INT NOT NULL DEFAULT 0,
    [Children] INT NOT NULL DEFAULT 0,
    [Phone] NVARCHAR(MAX) NULL,
    [Email] NVARCHAR(MAX) NULL,
    [Notes] NVARCHAR(MAX) NULL,
    [Occasion] NVARCHAR(MAX) NULL,
    [Section] NVARCHAR(MAX) NULL,
    [SeatingChartId] INT NOT NULL DEFAULT 0,
    [PreAuthId] INT NOT NULL DEFAULT 0,
    [Pager] NVARCHAR(MAX) NULL,
    [Seated] BIT NOT NULL DEFAULT 0,
    [Confirmed] BIT NOT NULL DEFAULT 0,
    [Canceled] BIT NOT NULL DEFAULT 0,
    [NoShow] BIT NOT NULL DEFAULT 0,
    [Field1] BIT NOT NULL DEFAULT 0,
    [Field2] BIT NOT NULL DEFAULT 0,
    [Field3] BIT NOT NULL DEFAULT 0,
    [Field4] BIT NOT NULL DEFAULT 0,
    [ReservationDate] DATETIME NOT NULL DEFAULT GETDATE(),
    [ConfirmedDateTime] DATETIME NOT NULL DEFAULT GETDATE(),
    [TimeDateStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [LastUpdated] DATETIME NOT NULL DEFAULT GETDATE(),
    [UserId] INT NOT NULL DEFAULT 0,
    [Archived] BIT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [MerchantId] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[RevenueCenters] (
    [RevenueCenterId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RevenueCenter] NVARCHAR(50) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[RewardsRules] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [RuleDate] DATETIME NOT NULL DEFAULT GETDATE(),
    [Amount] FLOAT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [MerchantId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[RoomCharges] (
    [RoomChargeId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TicketId] INT NULL,
    [RoomNum] NVARCHAR(10) NULL,
    [Folio] NVARCHAR(50) NULL,
    [FolioNumber] INT NULL DEFAULT 0,
    [TxAmount] FLOAT NULL DEFAULT 0,
    [GratuityAmount] FLOAT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [PMSSent] NVARCHAR(MAX) NULL,
    [PMSResponse] NVARCHAR(MAX) NULL,
    [TerminalId] INT NULL,
    [UserId] INT NULL,
    [Archived] BIT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0,
    [IsSynced] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[Schedule] (
    [ScheduleId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [HourlyPay] FLOAT NULL DEFAULT 0,
    [EndTime] DATETIME NULL,
    [Notes] NVARCHAR(MAX) NULL,
    [PermissionId] INT NULL,
    [SchDate] DATETIME NULL,
    [ShiftId] INT NULL,
    [StartTime] DATETIME NULL,
    [UserId] INT NULL
)
GO
CREATE TABLE [dbo].[ScheduleShifts] (
    [BackgroundColor] VARCHAR(50) NULL,
    [ShiftId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO
CREATE TABLE [dbo].[SeatingChartDetails] (
    [SeatingChartId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FillColor] NVARCHAR(MAX) NULL,
    [ImageH] FLOAT NULL DEFAULT 0,
    [ImageOnly] BIT NULL DEFAULT 0,
    [ImageW] FLOAT NULL DEFAULT 0,
    [LineColor] NVARCHAR(MAX) NULL,
    [MaximumGuests] INT NULL DEFAULT 0,
    [PositionX] FLOAT NULL DEFAULT 0,
    [PositionY] FLOAT NULL DEFAULT 0,
    [RoomID] INT NULL,
    [ShowCaption] BIT NULL DEFAULT 0,
    [StyleKey] NVARCHAR(MAX) NULL,
    [TableCaption] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[SeatingCharts] (
    [SeatingChartsId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonCaption] NVARCHAR(MAX) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [ImageId] INT NULL,
    [IsDefault] BIT NULL DEFAULT 0,
    [BackgroundColorTop] NVARCHAR(MAX) NULL,
    [BackgroundColorBottom] VARCHAR(30) NULL
)
GO
CREATE TABLE [dbo].[ServerDeposits] (
    [ServerDepositId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EndShift] BIT NULL DEFAULT 0,
    [DrawerResetId] INT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0,
    [UserId] INT NULL,
    [TerminalId] INT NULL,
    [CashDrawerId] INT NULL,
    [Archived] BIT NULL DEFAULT 0,
    [DrawerReset] BIT NULL DEFAULT 0,
    [Amount] FLOAT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[SevenShiftsLog] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TransactionType] NVARCHAR(MAX) NULL,
    [Request] NVARCHAR(MAX) NULL,
    [Response] NVARCHAR(MAX) NULL,
    [Status] NVARCHAR(MAX) NULL,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[SmsLog] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Phone] NVARCHAR(MAX) NULL,
    [Message] NVARCHAR(MAX) NULL,
    [UserId] INT NOT NULL DEFAULT 0,
    [Sid] NVARCHAR(MAX) NULL,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[SpecialEvents] (
    [SpecialEventId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SpecialEventDescription] NVARCHAR(255) NOT NULL DEFAULT '',
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[SqlScripts] (
    [SqlScriptID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Script] NVARCHAR(MAX) NULL,
    [Name] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[StoreMessages] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserName] NVARCHAR(50) NULL,
    [StoreId] NVARCHAR(36) NULL,
    [Message] NVARCHAR(MAX) NULL,
    [ToStore] BIT NULL DEFAULT 0,
    [IsRead] BIT NULL DEFAULT 0,
    [PosReceived] BIT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [MerchantId] NVARCHAR(36) NULL,
    [Received] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[Suppliers] (
    [SupplierId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Supplier] NVARCHAR(50) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [Address] NVARCHAR(255) NULL,
    [Phone] NVARCHAR(50) NULL,
    [Hours] NVARCHAR(50) NULL,
    [AdditionalNotes] NVARCHAR(50) NULL,
    [IsPreferred] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[TableStatusDefinitions] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TableStatusId] INT NOT NULL DEFAULT 0,
    [Description] NVARCHAR(MAX) NULL,
    [Position] INT NOT NULL DEFAULT 0,
    [Color] NVARCHAR(MAX) NULL,
    [Disable] BIT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [MerchantId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[TableStatusEvents] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SeatingChartId] INT NOT NULL DEFAULT 0,
    [TicketId] INT NOT NULL DEFAULT 0,
    [TableStatusId] INT NOT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [UserId] INT NOT NULL DEFAULT 0,
    [Archived] BIT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [MerchantId] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID()
)
GO
CREATE TABLE [dbo].[TabletServerCustomerReceipts] (
    [TabletServerCustomerReceiptId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TicketId] INT NULL,
    [TimeDateStamp] DATETIME NULL DEFAULT GETDATE(),
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL,
    [PrinterId] INT NULL
)
GO
CREATE TABLE [dbo].[TabletServerPrintJobs] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PrinterId] INT NOT NULL DEFAULT 0,
    [ReportText] NVARCHAR(MAX) NULL,
    [DocumentName] NVARCHAR(MAX) NULL,
    [IsPrinted] BIT NOT NULL DEFAULT 0,
    [TimeStamp] DATETIME NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE [dbo].[Taxes] (
    [TaxRateId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Enabled] BIT NULL DEFAULT 0,
    [ShortName] NVARCHAR(MAX) NULL,
    [Tax1Abb] NVARCHAR(MAX) NULL,
    [Tax1Alias] NVARCHAR(MAX) NULL,
    [Tax1Minimum] FLOAT NULL DEFAULT 0,
    [Tax1Value] FLOAT NULL DEFAULT 0,
    [Tax2Abb] NVARCHAR(MAX) NULL,
    [Tax2Alias] NVARCHAR(MAX) NULL,
    [Tax2Minimum] FLOAT NULL DEFAULT 0,
    [Tax2Value] FLOAT NULL DEFAULT 0,
    [Tax3Abb] NVARCHAR(MAX) NULL,
    [Tax3Alias] NVARCHAR(MAX) NULL,
    [Tax3Minimum] FLOAT NULL DEFAULT 0,
    [Tax3Value] FLOAT NULL DEFAULT 0,
    [TaxName] NVARCHAR(MAX) NULL,
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[TextMessages] (
    [TextMessageId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Subject] NVARCHAR(MAX) NULL,
    [MessageBody] NVARCHAR(MAX) NULL,
    [EmailPhone] NVARCHAR(MAX) NULL,
    [IsSms] BIT NOT NULL DEFAULT 0,
    [Sent] BIT NOT NULL DEFAULT 0,
    [ServerResponse] NVARCHAR(MAX) NULL,
    [TimeDateStamp] DATETIME NOT NULL DEFAULT GETDATE(),
    [UserId] INT NOT NULL DEFAULT 0,
    [PosStationId] INT NOT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NOT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL,
    [MerchantId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[TicketDetails] (
    [TicketDetailsId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TimeDateStamp] DATETIME2(7) NULL DEFAULT GETDATE(),
    [TicketId] INT NULL,
    [ItemTypeId] INT NULL,
    [ItemId] INT NULL,
    [Price] FLOAT NULL DEFAULT 0,
    [Tax] FLOAT NULL DEFAULT 0,
    [TaxRateId] SMALLINT NULL,
    [BoundItem] NVARCHAR(50) NULL,
    [TakeOut] BIT NULL DEFAULT 0,
    [Quantity] FLOAT NULL DEFAULT 0,
    [TaxTotal] FLOAT NULL DEFAULT 0,
    [GuestId] INT NULL,
    [MiscPrinterId] INT NULL,
    [Removed] BIT NULL DEFAULT 0,
    [RemovedItemReasonId] INT NULL,
    [RefundId] INT NULL,
    [HoldDateTime] DATETIME2(7) NULL,
    [IniQty] FLOAT NULL DEFAULT 0,
    [Deposit] FLOAT NULL DEFAULT 0,
    [PrepPrinters] NVARCHAR(100) NULL,
    [PrepText] NVARCHAR(100) NULL,
    [PrepText2] NVARCHAR(100) NULL,
    [InventoryAdjust] FLOAT NULL DEFAULT 0,
    [IsModifier] BIT NULL DEFAULT 0,
    [IsSpecialPrice] BIT NULL DEFAULT 0,
    [UserId] INT NULL,
    [CompUserId] INT NULL,
    [LineDiscountUserId] INT NULL,
    [VoidUserId] INT NULL,
    [PriceChangeUserId] INT NULL,
    [LabelPrinters] NVARCHAR(5) NULL,
    [LineItemDiscountAmount] FLOAT NOT NULL DEFAULT 0,
    [LineItemDiscountValue] FLOAT NOT NULL DEFAULT 0,
    [LineItemDiscountType] INT NOT NULL DEFAULT 0,
    [OriginalPrice] FLOAT NULL DEFAULT 0,
    [InventoryAddedQty] FLOAT NULL DEFAULT 0,
    [RevenueCenterId] INT NULL,
    [PreTaxDiscountAmount] FLOAT NOT NULL DEFAULT 0,
    [PreTaxDiscountType] INT NOT NULL DEFAULT 0,
    [PreTaxDiscountName] NVARCHAR(MAX) NULL,
    [PreTaxDiscountUserId] INT NOT NULL DEFAULT 0,
    [PreTaxDiscountId] INT NOT NULL DEFAULT 0,
    [GuestName] NVARCHAR(50) NULL,
    [ItemNotes] NVARCHAR(50) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [ItemNameLanguage2] NVARCHAR(MAX) NULL,
    [ItemName] NVARCHAR(50) NULL,
    [ItemStatusID] INT NULL,
    [PreTaxDiscountCount] INT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[Tickets] (
    [TicketId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserId] INT NULL,
    [CustomerDetailsId] INT NULL,
    [OrderTypeId] INT NULL,
    [SeatingChartId] INT NULL,
    [TerminalId] INT NULL,
    [Guests] INT NULL DEFAULT 0,
    [Subtotal] FLOAT NULL DEFAULT 0,
    [Tax1] FLOAT NULL DEFAULT 0,
    [Tax2] FLOAT NULL DEFAULT 0,
    [Tax3] FLOAT NULL DEFAULT 0,
    [TaxExempt] BIT NULL DEFAULT 0,
    [Discount] FLOAT NULL DEFAULT 0,
    [Split] INT NULL DEFAULT 0,
    [Combined] BIT NULL DEFAULT 0,
    [NewTicketId] INT NULL,
    [GratuityAmount] FLOAT NULL DEFAULT 0,
    [Bank] BIT NULL DEFAULT 0,
    [BarTabId] INT NULL DEFAULT 0,
    [Settled] BIT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0,
    [VoidUserId] INT NULL,
    [VoidReasonId] INT NULL,
    [Notes] NVARCHAR(MAX) NULL,
    [TimeDateStamp] DATETIME2(7) NULL DEFAULT GETDATE(),
    [DeliveryStatus] INT NULL DEFAULT 0,
    [DrawerId] INT NULL,
    [DrawerReset] BIT NULL DEFAULT 0,
    [Archived] BIT NULL DEFAULT 0,
    [CheckIn] BIT NULL DEFAULT 0,
    [RefundId] INT NULL,
    [BarTaxInc1] FLOAT NULL DEFAULT 0,
    [BarTaxInc2] FLOAT NULL DEFAULT 0,
    [BarTaxInc3] FLOAT NULL DEFAULT 0,
    [SRMStatus] INT NULL DEFAULT 0,
    [WebOrderId] INT NULL,
    [DelayOrderDateTime] DATETIME2(7) NULL,
    [OrderStarted] DATETIME2(7) NULL,
    [DelayOrder] BIT NULL DEFAULT 0,
    [DeliveryCharge] FLOAT NULL DEFAULT 0,
    [SurchargeAmount] FLOAT NULL DEFAULT 0,
    [GratuityTypeID] INT NULL,
    [LoyaltyCardId] INT NULL,
    [LoyaltyCardBonus] FLOAT NULL DEFAULT 0,
    [DrawerResetId] INT NULL DEFAULT 0,
    [CompUserId] INT NULL,
    [CombineUserId] INT NULL,
    [SplitUserId] INT NULL,
    [CallCenterTicketId] INT NULL,
    [CustomerName] NVARCHAR(MAX) NULL,
    [ThirdPartyId] NVARCHAR(MAX) NULL,
    [UberEatsOrderId] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [OrderStatus] INT NULL DEFAULT 0,
    [LoyaltyCardTrack] VARCHAR(100) NULL,
    [PosOrderId] INT NULL,
    [PosReceived] BIT NULL DEFAULT 0,
    [OrderUpdated] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(36) NULL,
    [OrderType] INT NULL DEFAULT 0,
    [Permanant] NVARCHAR(255) NULL
)
GO
CREATE TABLE [dbo].[TimeSheet] (
    [TimeSheetId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [HourlyPay] FLOAT NULL DEFAULT 0,
    [OTHours1] FLOAT NULL DEFAULT 0,
    [OTHours2] FLOAT NULL DEFAULT 0,
    [LaborCost] FLOAT NULL DEFAULT 0,
    [TipableSales] FLOAT NULL DEFAULT 0,
    [CashDrawerId] INT NULL,
    [EndBank] FLOAT NULL DEFAULT 0,
    [GratuitiesCash] FLOAT NULL DEFAULT 0,
    [GratuitiesNonCash] FLOAT NULL DEFAULT 0,
    [HouseBank] BIT NULL DEFAULT 0,
    [IsClockedOut] BIT NULL DEFAULT 0,
    [PayType] INT NULL DEFAULT 0,
    [PermissionId] INT NULL,
    [ShiftEnd] DATETIME NULL,
    [ShiftStart] DATETIME NULL,
    [StartBank] FLOAT NULL DEFAULT 0,
    [ThirdPartyId] NVARCHAR(MAX) NULL,
    [UseBank] BIT NULL DEFAULT 0,
    [UserId] INT NULL,
    [Archived] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[TimeSheetBreaks] (
    [BreakId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BreakEnd] DATETIME NULL,
    [BreakStart] DATETIME NULL,
    [TimeSheetId] INT NULL
)
GO
CREATE TABLE [dbo].[Transactions] (
    [TransactionId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TransactionTypeId] INT NULL,
    [TicketId] INT NULL,
    [UserId] INT NULL,
    [TerminalId] INT NULL,
    [CashDrawerId] INT NULL,
    [Amount] FLOAT NULL DEFAULT 0,
    [GratuityAmount] FLOAT NULL DEFAULT 0,
    [AmountTendered] FLOAT NULL DEFAULT 0,
    [Void] BIT NULL DEFAULT 0,
    [TimeDateStamp] DATETIME2(7) NULL DEFAULT GETDATE(),
    [BankCheckNumber] INT NULL DEFAULT 0,
    [Archived] BIT NULL DEFAULT 0,
    [DrawerReset] BIT NULL DEFAULT 0,
    [ExtAuthCode] INT NULL DEFAULT 0,
    [DrawerResetId] INT NULL DEFAULT 0,
    [ExtendedInfo] NVARCHAR(MAX) NULL,
    [CashDiscount] FLOAT NULL DEFAULT 0,
    [CreditCardFees] FLOAT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[TransactionTypes] (
    [TransactionTypeId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] NVARCHAR(50) NULL,
    [TransactionType] NVARCHAR(50) NULL,
    [ButtonPosition] INT NULL DEFAULT 0,
    [OpenDrawer] BIT NULL DEFAULT 0,
    [Disable] BIT NULL DEFAULT 0,
    [CurrencyFieldEnabled] BIT NOT NULL DEFAULT 0,
    [CurrencyFieldDescription] NVARCHAR(50) NULL,
    [AddCurrencyFieldToTotal] BIT NOT NULL DEFAULT 0,
    [TextFieldEnabled] BIT NOT NULL DEFAULT 0,
    [TextFieldDescription] NVARCHAR(50) NULL,
    [ButtonImageOnly] BIT NOT NULL DEFAULT 0,
    [ButtonIcon] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [StoreId] NVARCHAR(MAX) NULL
)
GO
CREATE TABLE [dbo].[uiLoginButtons] (
    [ButtonId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonDescription] NVARCHAR(50) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[uiTransactionButtons] (
    [ButtonId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Description] NVARCHAR(50) NULL,
    [ButtonCaption] NVARCHAR(50) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [ButtonImageId] INT NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[Users] (
    [UserId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AlternatePhone] NVARCHAR(MAX) NULL,
    [AutoInsuranceCompany] NVARCHAR(MAX) NULL,
    [AutoInsuranceId] NVARCHAR(MAX) NULL,
    [Country] NVARCHAR(MAX) NULL,
    [Disable] BIT NULL DEFAULT 0,
    [DriverLicenseId] NVARCHAR(MAX) NULL,
    [EmailAddress] NVARCHAR(MAX) NULL,
    [FaxNumber] NVARCHAR(MAX) NULL,
    [FirstName] NVARCHAR(MAX) NULL,
    [LanguageId] INT NULL,
    [LastName] NVARCHAR(MAX) NULL,
    [LoginId] INT NULL,
    [MobilePhone] NVARCHAR(MAX) NULL,
    [PagerNumber] NVARCHAR(MAX) NULL,
    [PagerPin] NVARCHAR(MAX) NULL,
    [PermissionId] INT NULL,
    [Salutation] NVARCHAR(MAX) NULL,
    [Suffix] NVARCHAR(MAX) NULL,
    [ThirdPartyId] NVARCHAR(MAX) NULL,
    [TimeClockMandatory] BIT NULL DEFAULT 0,
    [iButtonSN] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [IsSynced] BIT NULL DEFAULT 0,
    [LoginPassword] NVARCHAR(255) NULL,
    [UserName] NVARCHAR(255) NULL,
    [CardTrackData] NVARCHAR(255) NULL,
    [UberEatsPosUserId] INT NULL,
    [MiddleName] NVARCHAR(50) NULL
)
GO
CREATE TABLE [dbo].[VoidReasons] (
    [VoidReasonId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ButtonPosition] INT NULL DEFAULT 0,
    [Disabled] BIT NULL DEFAULT 0,
    [IsSynced] BIT NULL DEFAULT 0,
    [VoidReason] NVARCHAR(MAX) NULL,
    [RowGuid] UNIQUEIDENTIFIER NOT NULL DEFAULT NEWID(),
    [StoreId] NVARCHAR(36) NULL
)
GO
CREATE TABLE [dbo].[WebOrderReadyTime] (
    [WebOrderReadyTimeId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [WebOrderReadyTimeDesc] NVARCHAR(50) NULL,
    [MinutesOffset] INT NULL DEFAULT 0,
    [ButtonPosition] INT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[WebOrderStatus] (
    [WebOrderStatusId] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [WebOrderStatusDesc] NVARCHAR(50) NULL,
    [SendEmail] BIT NULL DEFAULT 0,
    [SendSMS] BIT NULL DEFAULT 0,
    [CheckIn] BIT NULL DEFAULT 0,
    [ButtonPosition] INT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[WordFilters] (
    [Id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SearchText] NVARCHAR(200) NULL,
    [ReplaceText] NVARCHAR(200) NULL
)
GO
INSERT INTO [dbo].[LocationSettingsNumeric] ([SettingKey], [SettingValue], [Description], [LocationSettingsTypeId]) VALUES (N'DatabaseVersion', 364, N'Database Version', 40)
GO
