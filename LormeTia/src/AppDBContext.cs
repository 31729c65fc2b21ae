/*
 * Entity Framework 6 context through which the program reads and writes its database. The
 * constructor takes the connection string from ConnectionString.ConnString() and turns off
 * database initialization, so the schema must already exist. Each DbSet property adds its entity
 * type to the model and gives queries an entry point. OnModelCreating then overrides the table
 * names for the types whose tables differ from what the naming convention would produce.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations.Schema;

using SettingsHelpers;
using System.Data.Entity;

namespace LormeTia
{
    public class AppDBContext : DbContext
    {
        /// <summary>
        /// ConnString() is called on every construction. An exception from it propagates out of the
        /// constructor, since nothing here catches it.
        /// </summary>
        public AppDBContext() : base(ConnectionString.ConnString())
        {
            // Passing null removes the initializer, so EF neither creates, drops nor checks the
            // schema against the model. A missing table or column only shows up as an error when a
            // query or SaveChanges touches it.
            Database.SetInitializer<AppDBContext>(null);
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// EF6 calls this once per context type, when it first builds the model, and caches the
        /// result. These mappings therefore apply to every AppDBContext in the process, and a
        /// change here needs a restart to take effect.
        /// </summary>
        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            // Any exception is logged and swallowed, and the calls after the failing one are
            // skipped. Those entities then fall back to the convention, which pluralizes the class
            // name; for example, DrawerResetLog would map to DrawerResetLogs.
            try
            {

                //Use this code for renaming specific tables.
                modelBuilder.Entity<LocationSettingsBoolean>().ToTable("LocationSettingsBoolean");
                // Without this call, the convention would name the table LocationSettingsNumerics;
                // the call pins the singular name instead.
                modelBuilder.Entity<LocationSettingsNumeric>().ToTable("LocationSettingsNumeric");
                modelBuilder.Entity<LocationSettingsString>().ToTable("LocationSettingsStrings");
                modelBuilder.Entity<LocationSettingsDate>().ToTable("LocationSettingsDate");
                modelBuilder.Entity<LocationSettingsTime>().ToTable("LocationSettingsTime");
                modelBuilder.Entity<BusinessDayLog>().ToTable("BusinessDayLog");
                // The class carries an Info suffix that the table name lacks, so the name is set
                // explicitly. The same holds for the other LogInfo classes below.
                modelBuilder.Entity<DatacapTransactionLogInfo>().ToTable("DatacapTransactionLog");
                modelBuilder.Entity<DrawerResetLog>().ToTable("DrawerResetLog");
                // The class name starts with an underscore, so the table name is given outright
                // rather than derived from the class.
                modelBuilder.Entity<_Optional>().ToTable("Optionals");
                modelBuilder.Entity<Schedule>().ToTable("Schedule");
                modelBuilder.Entity<PermissionMapping>().ToTable("PermissionMapping");
                modelBuilder.Entity<DiscountsLog>().ToTable("DiscountsLog");
                // StoreInfo rows live in CallCenterStores, which is also the name of the DbSet
                // property that exposes them further down. EF6 takes table names from classes, not
                // from DbSet property names, so this call is what links the two.
                modelBuilder.Entity<StoreInfo>().ToTable("CallCenterStores");
                modelBuilder.Entity<SmsLogInfo>().ToTable("SmsLog");
                modelBuilder.Entity<DebugLogInfo>().ToTable("DebugLog");
                modelBuilder.Entity<SevenShiftsLogInfo>().ToTable("SevenShiftsLog");
                modelBuilder.Entity<InventoryAdjustLogInfo>().ToTable("InventoryAdjustLog");
                modelBuilder.Entity<InventoryAuditLogInfo>().ToTable("InventoryAuditLog");
                // PermissionOverridesLogInfo is declared in the global namespace rather than
                // LormeTia, and it has no Table attribute, so this line alone sets its table.
                modelBuilder.Entity<PermissionOverridesLogInfo>().ToTable("PermissionOverridesLog");

            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }

        /// <summary>
        /// EF6 assigns a DbSet instance to each of these public settable properties when the
        /// context is constructed, so they are not null on a live context. AgeVerificationLog's
        /// class has its own Table attribute, so it needs no entry in OnModelCreating.
        /// </summary>
        public DbSet<AgeVerificationLog> AgeVerificationLog { get; set; }

        /// <summary>
        /// If AgeVerificationMethod has no Table attribute, the convention names this table
        /// AgeVerificationMethods, which matches the property name.
        /// </summary>
        public DbSet<AgeVerificationMethod> AgeVerificationMethods { get; set; }

        public DbSet<BarMenu> BarMenuItems { get; set; }

        public DbSet<BarMenuSpecial> BarMenuSpecials { get; set; }

        /// <summary>
        /// The property name BarModifiers differs from its class, BarOptional. Queries use the
        /// property name, while the table name still comes from the class.
        /// </summary>
        public DbSet<BarOptional> BarModifiers { get; set; }

        public DbSet<BarPrep> BarPrepItems { get; set; }

        public DbSet<BarRecipeCategory> BarRecipeCategories { get; set; }

        public DbSet<BarRecipe> BarRecipes { get; set; }

        public DbSet<BarTab> BarTabs { get; set; }

        public DbSet<CallerIdEntry> CallerIdEntries { get; set; }

        public DbSet<CallCenterPrepPrinter> CallCenterPrepPrinters { get; set; }

        /// <summary>
        /// This set reads the CallCenterStores table that OnModelCreating assigns to StoreInfo.
        /// </summary>
        public DbSet<StoreInfo> CallCenterStores { get; set; }

        public DbSet<CashDrop> CashDrops { get; set; }

        public DbSet<CreditCardTransaction> CreditCardTransactions { get; set; }

        /// <summary>
        /// The five LocationSettings sets (BooleanSettings, DateSettings, NumericSettings,
        /// StringSettings and TimeSettings) each map to a table named in OnModelCreating.
        /// LocationSettingsTypes has no such call.
        /// </summary>
        public DbSet<LocationSettingsBoolean> BooleanSettings { get; set; }

        public DbSet<BusinessDayLog> BusinessDayLog { get; set; }

        public DbSet<CloudbedsTransaction> CloudbedsTransactions { get; set; }

        public DbSet<Combo> Combos { get; set; }

        public DbSet<CustomerAccount> CustomerAccounts { get; set; }

        public DbSet<CustomerAccountTransaction> CustomerAccountTransactions { get; set; }

        public DbSet<Customer> Customers { get; set; }

        public DbSet<CustomerDetail> CustomerDetails { get; set; }

        public DbSet<CustomerType> CustomerTypes { get; set; }

        /// <summary>
        /// DatacapTransactionLogInfo reads the DatacapTransactionLog table, as set in
        /// OnModelCreating, rather than the pluralized class name.
        /// </summary>
        public DbSet<DatacapTransactionLogInfo> DatacapTransactionLog { get; set; }

        public DbSet<DCDirectDevice> DCDirectDevices { get; set; }

        public DbSet<DataServiceReceiptPrinter> DataServiceReceiptPrinters { get; set; }

        public DbSet<LocationSettingsDate> DateSettings { get; set; }

        public DbSet<DebugLogInfo> DebugLog { get; set; }

        public DbSet<Delivery> Deliveries { get; set; }

        public DbSet<DeliveryAppRegistration> DeliveryAppRegistrations { get; set; }

        public DbSet<DeliveryAppTransfer> DeliveryAppTransfers { get; set; }

        public DbSet<DeliveryZone> DeliveryZones { get; set; }

        public DbSet<DiscountAssignment> DiscountAssignments { get; set; }

        public DbSet<Discount> Discounts { get; set; }

        public DbSet<DiscountsLog> DiscountsLog { get; set; }

        /// <summary>
        /// Class names starting in lowercase, such as dnImagePath, uiLoginButton and
        /// uiTransactionButton, are used as they are by the naming convention: pluralized but not
        /// recased, so dnImagePath becomes dnImagePaths unless the class carries a Table attribute.
        /// </summary>
        public DbSet<dnImagePath> DnImagePaths { get; set; }

        public DbSet<DrawerCount> DrawerCounts { get; set; }

        public DbSet<DrawerResetLog> DrawerResetLog { get; set; }

        public DbSet<DriverDeposit> DriverDeposits { get; set; }

        public DbSet<EmailMessage> EmailMessages { get; set; }

        public DbSet<EmployeeActionsLog> EmployeeActionsLog { get; set; }

        /// <summary>
        /// Like the other sets without a mapping call, EmployeeFingerprint and EndOfDayReport rely
        /// on attributes on their classes or on the pluralizing convention for their table names.
        /// </summary>
        public DbSet<EmployeeFingerprint> EmployeeFingerprints { get; set; }
        public DbSet<EndOfDayReport> EndOfDayReports { get; set; }

        public DbSet<EndShiftLog> EndShiftLog { get; set; }

        public DbSet<EventPricing> EventPricing { get; set; }

        public DbSet<ForeignCurrency> ForeignCurrencies { get; set; }

        public DbSet<ForeignLanguage> ForeignLanguages { get; set; }

        public DbSet<GiftCard> GiftCards { get; set; }

        public DbSet<GiftCardServerLog> GiftCardServerLog { get; set; }

        public DbSet<GiftCardTransaction> GiftCardTransactions { get; set; }

        public DbSet<ImageCategory> ImageCategories { get; set; }

        public DbSet<Image> Images { get; set; }

        public DbSet<InventoryAdjustLogInfo> InventoryAdjustLog { get; set; }

        public DbSet<InventoryAdjustReason> InventoryAdjustReasons { get; set; }

        public DbSet<InventoryAisle> InventoryAisles { get; set; }

        public DbSet<InventoryCategory> InventoryCategories { get; set; }

        public DbSet<InventoryDailyTotal> InventoryDailyTotals { get; set; }

        public DbSet<InventoryItemAssignment> InventoryItemAssignments { get; set; }

        public DbSet<Inventory> InventoryItems { get; set; }

        public DbSet<InventoryReceived> InventoryReceived { get; set; }

        public DbSet<InventoryUnit> InventoryUnits { get; set; }

        public DbSet<InventoryUsage> InventoryUsage { get; set; }

        /// <summary>
        /// InventoryAuditLogInfo, like InventoryAdjustLogInfo above, keeps its Info suffix out of
        /// the table name through OnModelCreating.
        /// </summary>
        public DbSet<InventoryAuditLogInfo> InventoryAuditLog { get; set; }

        public DbSet<ItemType> ItemTypes { get; set; }

        public DbSet<HTMLTemplate> HtmlTemplates { get; set; }

        public DbSet<KeyboardMap> KeyboardMapList { get; set; }

        public DbSet<LabelPrinterDeviceSetting> LabelPrinterDeviceSettings { get; set; }

        public DbSet<LabelPrintJob> LabelPrintJobs { get; set; }

        public DbSet<Language> Languages { get; set; }

        public DbSet<LocationSettingsType> LocationSettingsTypes { get; set; }

        public DbSet<LoyaltyCardTransaction> LoyaltyCardTransactions { get; set; }

        public DbSet<LoyaltyCardPointsLog> LoyaltyCardPointsLog { get; set; }

        public DbSet<MenuCategory> MenuCategories { get; set; }

        public DbSet<MenuComboDefinition> MenuComboDefinitions { get; set; }

        public DbSet<MenuComboMap> MenuComboMap { get; set; }

        public DbSet<MenuItemCounter> MenuItemCounters { get; set; }

        public DbSet<MenuOptionalAssignment> MenuOptionalAssignments { get; set; }

        public DbSet<Message> Messages { get; set; }

        public DbSet<MobileAppSetting> MobileAppSettings { get; set; }

        public DbSet<NoSaleLog> NoSaleLogs { get; set; }

        public DbSet<NoSaleReason> NoSaleReasons { get; set; }

        public DbSet<LocationSettingsNumeric> NumericSettings { get; set; }

        public DbSet<OptionalGroup> OptionalGroups { get; set; }

        public DbSet<OptionalLevel> OptionalLevels { get; set; }

        /// <summary>
        /// The property name Optionals matches the table fixed for _Optional, so the property and
        /// the table agree here.
        /// </summary>
        public DbSet<_Optional> Optionals { get; set; }

        public DbSet<OrderNote> OrderNotes { get; set; }

        public DbSet<OrderType> OrderTypes { get; set; }

        public DbSet<PaidOutReason> PaidOutReasons { get; set; }

        public DbSet<PaidOutTransaction> PaidOutTransactions { get; set; }

        public DbSet<PaidOutVendor> PaidOutVendors { get; set; }

        public DbSet<PayRate> PayRates { get; set; }

        /// <summary>
        /// This set maps to the table of the same name, not the convention's PermissionMappings,
        /// because of the ToTable call.
        /// </summary>
        public DbSet<PermissionMapping> PermissionMapping { get; set; }

        public DbSet<Permission> Permissions { get; set; }
        
        /// <summary>
        /// Permission overrides are stored through this set in the PermissionOverridesLog table.
        /// The class sits in the global namespace but is used here without qualification.
        /// </summary>
        public DbSet<PermissionOverridesLogInfo> PermissionOverridesLog { get; set; }

        public DbSet<PMSTransaction> PmsTransactions { get; set; }

        public DbSet<PrepPrinterDeviceSetting> PrepPrinterDeviceSettings { get; set; }

        public DbSet<PrepTicket> PrepTickets { get; set; }

        public DbSet<PriceRule> PriceRules { get; set; }

        public DbSet<QBUpdateLog> QbUpdateLog { get; set; }

        public DbSet<QuickBooksSalesReceipt> QuickBooksSalesReceipts { get; set; }

        public DbSet<ReceiptTemplate> ReceiptTemplates { get; set; }

        public DbSet<Refund> Refunds { get; set; }

        public DbSet<RefundReason> RefundReasons { get; set; }

        public DbSet<RegularMenu> RegularMenuItems { get; set; }

        public DbSet<RegularMenuSpecial> RegularMenuSpecials { get; set; }

        public DbSet<RemoteDisplayLog> RemoteDisplayLog { get; set; }

        public DbSet<RemovedItemReason> RemovedItemReasons { get; set; }

        public DbSet<ReportDefinition> ReportDefinitions { get; set; }

        public DbSet<Reservation> Reservations { get; set; }

        public DbSet<RevenueCenter> RevenueCenters { get; set; }

        public DbSet<RewardsRule> RewardsRules { get; set; }

        public DbSet<RoomCharge> RoomCharges { get; set; }

        /// <summary>
        /// The property is plural, but the table stays Schedule, singular, because of the ToTable
        /// call.
        /// </summary>
        public DbSet<Schedule> Schedules { get; set; }

        public DbSet<SeatingChartDetail> SeatingChartDetails { get; set; }

        public DbSet<SeatingChart> SeatingCharts { get; set; }

        public DbSet<ServerDeposit> ServerDeposits { get; set; }

        public DbSet<SevenShiftsLogInfo> SevenShiftsLog { get; set; }

        public DbSet<SpecialEvent> SpecialEvents { get; set; }

        /// <summary>
        /// SmsLogInfo and DebugLogInfo read their singular tables, SmsLog and DebugLog, as set in
        /// OnModelCreating.
        /// </summary>
        public DbSet<SmsLogInfo> SmsLog { get; set; }

        public DbSet<SqlScript> SqlScripts { get; set; }

        public DbSet<LocationSettingsString> StringSettings { get; set; }

        public DbSet<StoreMessage> StoreMessages { get; set; }

        public DbSet<Supplier> Suppliers { get; set; }

        public DbSet<TableStatusDefinition> TableStatusDefinitions { get; set; }

        public DbSet<TableStatusEvent> TableStatusEvents { get; set; }

        public DbSet<TabletServerPrintJob> TabletServerPrintJobs { get; set; }

        public DbSet<Tax> Taxes { get; set; }

        public DbSet<TextMessage> TextMessages { get; set; }

        public DbSet<TicketDetail> TicketDetails { get; set; }

        public DbSet<Ticket> Tickets { get; set; }

        public DbSet<LocationSettingsTime> TimeSettings { get; set; }

        /// <summary>
        /// Entities with no mapping call are still named by their class under the convention, even
        /// when the property is singular; for example, TimeSheet maps to TimeSheets unless the
        /// class carries a Table attribute.
        /// </summary>
        public DbSet<TimeSheet> TimeSheet { get; set; }

        public DbSet<TimeSheetBreak> TimeSheetBreaks { get; set; }

        public DbSet<Transaction> Transactions { get; set; }

        public DbSet<TransactionType> TransactionTypes { get; set; }

        public DbSet<uiLoginButton> UiLoginButtons { get; set; }

        public DbSet<uiTransactionButton> UiTransactionButtons { get; set; }

        public DbSet<User> Users { get; set; }

        public DbSet<VoidReason> VoidReasons { get; set; }

        public DbSet<CallCenterPayment> CallCenterPayments { get; set; }

        public DbSet<OrderStatusUpdate> OrderStatusUpdates { get; set; }

        public DbSet<OrderEventDefinition> OrderEventDefinitions { get; set; }

        public DbSet<OrderEvent> OrderEvents { get; set; }

        public DbSet<WebOrderReadyTime> WebOrderReadyTime { get; set; }

        public DbSet<WebOrderStatus> WebOrderStatus { get; set; }

        /// <summary>
        /// Adding an entity means adding a DbSet here and, because the initializer is off, creating
        /// its table by hand. If its class name differs from the table, add a ToTable call in
        /// OnModelCreating as well.
        /// </summary>
        public DbSet<WordFilter> WordFilters { get; set; }
    }
}
