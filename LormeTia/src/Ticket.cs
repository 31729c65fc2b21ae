/*
 * Holds one ticket as a bindable object. It mixes nullable columns that Entity Framework reads and
 * writes with many NotMapped values that screens fill in for display. Most value fields start with
 * non-null defaults (0, 1, false, empty strings, or the construction time). The constructor then
 * creates the child objects and lists and registers six of those lists with Xamarin.Forms, so that
 * bindings reach them under a lock on the list itself. Each setter compares the incoming value
 * with its field, stores it only when it differs, and then calls OnPropertyChanged, which raises
 * PropertyChanged synchronously on the caller's thread. The AgeVerificationLog setter is the one
 * place that derives another value: it rebuilds AgeVerificationText from the log it is given.
 */
namespace LormeTia
{
    using Microsoft.VisualBasic;
    using SettingsHelpers;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Runtime.Serialization;
    using Xamarin.Forms;
    /// <summary>
    /// Ticket row with both stored columns and screen-only values. Every setter skips equal values
    /// and raises PropertyChanged only on a real change, so bindings never see redundant updates.
    /// Properties marked NotMapped are not read or written by Entity Framework.
    /// </summary>
    public class Ticket : INotifyPropertyChanged
    {
        /// <summary>
        /// Key value, left at 0 on a new instance until it is assigned.
        /// </summary>
        private int ticketId;
        /// <summary>
        /// Starting at 0 instead of null means HasValue is already true on a new ticket. Code that
        /// tests for null to find an unset id sees 0 instead. The same holds for the other nullable
        /// ids and amounts below that start at 0 or 0.0.
        /// </summary>
        private int? userId = 0;
        /// <summary>
        /// A stored nullable id. Nothing in this class ties it to the Customer or CustomerDetails
        /// objects the constructor creates. Setting it never replaces or reloads those objects.
        /// </summary>
        private int? customerDetailsId = 0;
        /// <summary>
        /// OrderTypeId is kept apart from the NotMapped OrderType object and its text and icon
        /// strings. Changing the id raises only its own event and leaves those display values as
        /// they were.
        /// </summary>
        private int? orderTypeId = 0;
        private int? seatingChartId = 0;
        /// <summary>
        /// Several counters and ids start at 1 rather than 0: TerminalId, Guests, Split, DrawerId,
        /// CashDrawerId and SplitEvenCount.
        /// </summary>
        private int? terminalId = 1;
        /// <summary>
        /// Guests starts at 1, so a new ticket reports one guest before anyone sets a count. The
        /// setter checks only for equality, so 0 or a negative number is stored as given.
        /// </summary>
        private int? guests = 1;
        /// <summary>
        /// Money values are double?, so sums are binary fractions. For example, 0.1 added three
        /// times gives 0.30000000000000004, not 0.3, and a value built that way never equals a
        /// literal 0.3.
        /// </summary>
        private double? subtotal = 0.0;
        private double? tax1 = 0.0;
        private double? tax2 = 0.0;
        private double? tax3 = 0.0;
        /// <summary>
        /// bool? has three states. A loaded null differs from false in every Equals check in the
        /// setters, so a change from null to false notifies.
        /// </summary>
        private bool? taxExempt = false;
        private int? taxExemptNumeric = 0;
        private double? discount = 0.0;
        private int? split = 1;
        private bool? combined = false;
        private int? newTicketId = 0;
        private double? gratuityAmount = 0.0;
        private bool? bank = false;
        private int? barTabId = 0;
        private bool? settled = false;
        /// <summary>
        /// The @ prefix lets the keyword void serve as a field name. Every read and write of this
        /// field keeps the prefix, while the public property is spelled Void and needs none.
        /// </summary>
        private bool? @void = false;
        private int? voidUserId = 0;
        private int? voidReasonId = 0;
        /// <summary>
        /// Strings start empty rather than null, so calls such as Length on a new instance do not
        /// throw. A setter can still store null, because none of them rejects it.
        /// </summary>
        private string notes = "";
        /// <summary>
        /// DateTime.Now is read once per instance when it is constructed, in local time.
        /// TimeDateStamp, DelayOrderDateTime, OrderStarted, TimeStarted and TimeSettled therefore
        /// start equal to within a few ticks.
        /// </summary>
        private DateTime? timeDateStamp = DateTime.Now;
        private int? deliveryStatus = 0;
        private int? drawerId = 1;
        private bool? drawerReset = false;
        private bool? archived = false;
        private bool? checkIn = false;
        private int? refundId = 0;
        private double? barTaxInc1 = 0.0;
        private double? barTaxInc2 = 0.0;
        private double? barTaxInc3 = 0.0;
        private int? sRMStatus = 0;
        private int? webOrderId = 0;
        private DateTime? delayOrderDateTime = DateTime.Now;
        private DateTime? orderStarted = DateTime.Now;
        private bool? delayOrder = false;
        private double? deliveryCharge = 0.0;
        private double? surchargeAmount = 0.0;
        private int? gratuityTypeID = 0;
        private int? loyaltyCardId = 0;
        private double? loyaltyCardBonus = 0.0;
        private int? drawerResetId = 0;
        private int? compUserId = 0;
        private int? combineUserId = 0;
        private int? splitUserId = 0;
        private int? callCenterTicketId = 0;
        private string customerName = "";
        private string thirdPartyId = "";
        private string uberEatsOrderId = "";
        /// <summary>
        /// rowGuid starts as Guid.Empty from the field default and is replaced in the constructor.
        /// If the constructor's try fails before that step, the ticket keeps Guid.Empty as its
        /// RowGuid.
        /// </summary>
        private Guid rowGuid;
        private bool? isSynced = false;
        private bool? orderDetailsButtonEnabled = false;
        private string balanceDueText = "";
        private bool? balanceDueVisible = false;
        private bool? settledVisible = false;
        private string row2DescriptionText = "";
        private int? orderId = 0;
        private string orderIdText = "";
        private string summaryForegroundColor = "";
        private string drawerResetIdText = "";
        private string userNameFirstLastInitial = "";
        private string userNameFull = "";
        private string userNameFirst = "";
        private int? callCenterOrderId = 0;
        private string ageVerificationText = "";
        private AgeVerificationLog _ageVerificationLog;
        private string orderHeaderText = "";
        private int? deliveryZoneId = 0;
        private string deliveryChargeText = "";
        /// <summary>
        /// DeliveryChargeVisible is held as an int? starting at 0, not as a bool?, so any binding
        /// to it receives a number.
        /// </summary>
        private int? deliveryChargeVisible = 0;
        private string orderTypeIconData = "";
        private string orderTypeText = "";
        private string orderTypeTextLCDDisplay = "";
        /// <summary>
        /// The constructor never creates an OrderType. It stays null until a caller assigns one, so
        /// code reading OrderType members on a new ticket has to allow for null.
        /// </summary>
        private OrderType orderType;
        private string seatingChartText = "";
        private double? orderTotal = 0.0;
        private double? orderTotalRounded = 0.0;
        private string orderTotalText = "";
        private double? subtotalBar = 0.0;
        private double? taxTotal = 0.0;
        private string surchargeText = "";
        private BarTab barTab;
        private string voidReasonText = "";
        private string voidUserNameFirstLastInitial = "";
        private string webPaymentMethod = "";
        private string currentOrderGuid = "";
        private int? currentGuestId = 0;
        private bool? isRecall = false;
        private int? transferServerId = 0;
        /// <summary>
        /// RemoteDisplayLog and ForeignCurrencyList are not created in the constructor. They stay
        /// null until a caller assigns them, so callers must null-check before enumerating.
        /// </summary>
        private ObservableCollection<PrepAlertType> prepAlerts;
        private bool? printLargeTicketIdAtBottom = false;
        private string editCustomerButtonText = "";
        private bool? changeSeatingChartButtonEnabled = false;
        private GiftCard giftCard;
        private double? loyaltyBonusAmount = 0.0;
        private LoyaltyCard loyaltyCard;
        private string startedDateText = "";
        private string startedTimeText = "";
        private string lastUpdateTimeText = "";
        private string customerNameText = "";
        private string delayOrderButtonCaption = "";
        private bool? combineIsSelected = false;
        private string addEditNameButtonText = "";
        private string storeId = "";
        private string merchantId = "";
        private bool? callCenterOrderUpdated = false;
        private bool? isCallCenterOrder = false;
        private int? cashierUserId = 0;
        private double? balanceDue = 0.0;
        private string orderTypeIcon = "";
        private string summaryHeaderBackground = "";
        private int? serverId = 0;
        private string serverNameText = "";
        /// <summary>
        /// timeStarted and timeSettled are plain DateTime, not nullable, so they can never be
        /// cleared to null. Both start at the construction time.
        /// </summary>
        private DateTime timeStarted = DateTime.Now;
        private string timeStartedText = "";
        private double? tax = 0.0;
        private double? totalCash = 0.0;
        private double? total = 0.0;
        private bool? stayOnOrderEntryScreen = false;
        private int? cashDrawerId = 1;
        private bool? quickServe = false;
        private double? paymentsReceived = 0.0;
        private string paymentsReceivedText = "";
        private bool? autoPrintReceipt = false;
        private bool? allowRecallEnabled = false;
        private bool? allowSettleEnabled = false;
        /// <summary>
        /// OrderNotes and PrepAlerts are ObservableCollection. They raise CollectionChanged on Add,
        /// Remove and Clear, unlike the List fields further down.
        /// </summary>
        private ObservableCollection<OrderNote> orderNotes;
        private string storeName = "";
        private bool? posReceived = false;
        private int? posOrderID = 0;
        private int? orderStatus = 0;
        private bool? orderUpdated = false;
        /// <summary>
        /// The List fields raise no collection-change events. Adding an item does not by itself
        /// refresh a bound view; only replacing the whole list through its setter raises
        /// PropertyChanged.
        /// </summary>
        private List<TicketDetail> ticketDetails;
        private Customer customer;
        private CustomerDetail customerDetails;
        private List<PrepTicket> prepTickets;
        private List<PrepTicketLog> prepTicketLog;
        private List<RemoteDisplayLog> remoteDisplayLog;
        private List<Transaction> transactions;
        private int? rewardsPoints = 0;
        private int? paymentMethod = 0;
        private double? paymentAmount = 0.0;
        private string paymentMethodDescription = "";
        private string receipt = "";
        private string decoder = "";
        private List<DiscountsLog> discountsLog;
        private RewardsCard rewardsCard;
        /// <summary>
        /// SplitEvenCount is a double? starting at 1.0, while Split is an int? starting at 1. They
        /// are separate fields, and neither setter touches the other.
        /// </summary>
        private double? splitEvenCount = 1.0;
        private string customerGuid = "";
        private string customerDetailsGuid = "";
        private bool? customerAccountSignatureSlip = false;
        private string customerAccountName = "";
        private List<ForeignCurrency> foreignCurrencyList;
        private DateTime timeSettled = DateTime.Now;
        private int? dwellTime = 0;
        /// <summary>
        /// OriginalTicketId starts at 0 and is unrelated in this class to TicketId and NewTicketId.
        /// </summary>
        private int? originalTicketId = 0;
        /// <summary>
        /// Creates every child object and list so bound screens never meet a null, then registers
        /// the lists for cross-thread binding.
        /// </summary>
        public Ticket()
        {
            // The whole body shares one try. If any step throws, every later step is skipped,
            // including the synchronization calls. The error is logged and the partly built
            // instance is still returned.
            try
            {
                // Each assignment here goes through the property setter. The field is still null,
                // so Equals fails and OnPropertyChanged runs. No outside handler can be attached
                // yet, but an override of the virtual OnPropertyChanged in a derived class runs
                // during this constructor, before the derived constructor's own body.
                this.BarTab = new BarTab();
                this.GiftCard = new GiftCard();
                this.LoyaltyCard = new LoyaltyCard();
                // If the new log has a null AgeVerificationMethod, the setter's own catch logs the
                // exception and returns normally. This constructor then continues to the lines
                // below instead of jumping to its catch.
                this.AgeVerificationLog = new AgeVerificationLog();
                // The lists must exist before the EnableCollectionSynchronization calls below,
                // because registration is tied to these exact instances.
                TicketDetails = new List<TicketDetail>();
                // Customer and CustomerDetails are fresh objects here. Nothing in this class links
                // them to CustomerDetailsId, CustomerGuid or CustomerDetailsGuid.
                this.Customer = new Customer();
                CustomerDetails = new CustomerDetail();
                // PrepTickets is created here but is not among the lists registered for
                // synchronization below. Bindings to it get no locking callback from this class.
                PrepTickets = new List<PrepTicket>();
                this.PrepTicketLog = new List<PrepTicketLog>();
                Transactions = new List<Transaction>();
                this.DiscountsLog = new List<DiscountsLog>();
                OrderNotes = new ObservableCollection<OrderNote>();
                PrepAlerts = new ObservableCollection<PrepAlertType>();
                this.RewardsCard = new RewardsCard();
                // Each new ticket gets its own identity here. A loaded row overwrites it through
                // the RowGuid setter.
                RowGuid = Guid.NewGuid();
                // isSynced already starts false, so this assignment takes the setter's early
                // return and raises no event.
                IsSynced = false;
                // Xamarin.Forms records this particular collection instance. A list later put in
                // place through a property setter is not registered by this class, and that list
                // must be registered again for cross-thread binding to stay locked. A null context
                // is passed, so the callback locks on the collection itself.
                BindingBase.EnableCollectionSynchronization(TicketDetails, null, ObservableCollectionCallback);
                // All six registrations pass the same callback, and the callback locks on
                // whichever list it is handed. Each list is therefore guarded by its own lock, and
                // two different lists never share one.
                BindingBase.EnableCollectionSynchronization(this.PrepTicketLog, null, ObservableCollectionCallback);
                BindingBase.EnableCollectionSynchronization(Transactions, null, ObservableCollectionCallback);
                BindingBase.EnableCollectionSynchronization(this.DiscountsLog, null, ObservableCollectionCallback);
                BindingBase.EnableCollectionSynchronization(OrderNotes, null, ObservableCollectionCallback);
                BindingBase.EnableCollectionSynchronization(PrepAlerts, null, ObservableCollectionCallback);
            }
            catch (Exception ex)
            {
                // Members assigned after the failing step keep their field defaults. Depending on
                // where the failure happened, child objects and lists may still be null, and
                // RowGuid may still be Guid.Empty.
                ErrorLog.WriteErrorLog(ex);
            }
        }

        /// <summary>
        /// Called by Xamarin.Forms whenever a binding reads or writes a registered collection. It
        /// runs the access inside a lock on that collection object. Any other code that changes one
        /// of these lists from another thread must lock the same list instance, or the lock
        /// protects nothing. The writeAccess flag is not used: reads and writes take the same
        /// exclusive lock.
        /// </summary>
        private void ObservableCollectionCallback(IEnumerable collection, object context, Action accessMethod, bool writeAccess)
        {
            // Exceptions thrown inside the access are logged and swallowed. The binding layer
            // therefore never sees the failure and simply continues.
            try
            {
                // lock uses Monitor, which is reentrant on the same thread, so an access that
                // reaches the same list again on this thread does not deadlock. A null collection
                // makes lock throw ArgumentNullException, which the catch below logs.
                lock (collection)
                {
                    // A null access delegate is skipped rather than invoked.
                    if (accessMethod != null)
                    {
                        // The access runs while the lock is held. A slow binding update therefore
                        // blocks every other thread waiting on the same list for its whole
                        // duration.
                        accessMethod();
                    }
                }
            }
            catch (Exception ex)
            {
                // By the time this runs, the lock statement has already released the monitor, so
                // logging never holds the collection lock.
                ErrorLog.WriteErrorLog(ex);
            }
        }

        /// <summary>
        /// Primary key for Entity Framework. It is a non-nullable int, so it uses == instead of
        /// Equals.
        /// </summary>
        [Key]
        public int TicketId
        {
            get
            {
                return ticketId;
            }
            set
            {
                // Setting the key to the value it already has returns before any write. For
                // example, assigning 0 to a new ticket raises nothing.
                if (ticketId == value)
                    return;
                ticketId = value;
                // nameof keeps the event name in step with the property name if the property is
                // renamed. A mismatched string would leave bindings on the old name without
                // refreshes.
                OnPropertyChanged(nameof(TicketId));
            }
        }

        public int? UserId
        {
            get
            {
                return userId;
            }
            // A call with the current value returns before the field write. A TwoWay binding that
            // writes back the value it just read therefore does not start another round of
            // notifications.
            set
            {
                // Equals on two nullable values is true when both are null, and true when both
                // hold the same number. Null to 0, or 0 to null, counts as a change and notifies.
                if (Equals(userId, value))
                    return;
                // The field is written before the event is raised, so a handler that reads UserId
                // during PropertyChanged already sees the new value.
                userId = value;
                OnPropertyChanged(nameof(UserId));
            }
        }

        public int? CustomerDetailsId
        {
            get
            {
                return customerDetailsId;
            }
            set
            {
                if (Equals(customerDetailsId, value))
                    return;
                customerDetailsId = value;
                OnPropertyChanged(nameof(CustomerDetailsId));
            }
        }

        public int? OrderTypeId
        {
            get
            {
                return orderTypeId;
            }
            set
            {
                if (Equals(orderTypeId, value))
                    return;
                orderTypeId = value;
                OnPropertyChanged(nameof(OrderTypeId));
            }
        }

        public int? SeatingChartId
        {
            get
            {
                return seatingChartId;
            }
            set
            {
                if (Equals(seatingChartId, value))
                    return;
                seatingChartId = value;
                OnPropertyChanged(nameof(SeatingChartId));
            }
        }

        /// <summary>
        /// TerminalId starts at 1 from its field. Writing 1 again on a fresh ticket raises nothing,
        /// while writing null raises one change.
        /// </summary>
        public int? TerminalId
        {
            get
            {
                return terminalId;
            }
            set
            {
                if (Equals(terminalId, value))
                    return;
                terminalId = value;
                OnPropertyChanged(nameof(TerminalId));
            }
        }

        public int? Guests
        {
            get
            {
                return guests;
            }
            set
            {
                if (Equals(guests, value))
                    return;
                guests = value;
                OnPropertyChanged(nameof(Guests));
            }
        }

        public double? Subtotal
        {
            get
            {
                return subtotal;
            }
            set
            {
                // For boxed doubles Equals treats NaN as equal to NaN, so setting NaN twice
                // notifies only once. 0.1 + 0.2 is not Equal to 0.3, so a recomputed total that
                // differs only by rounding still notifies.
                if (Equals(subtotal, value))
                    return;
                // The value is stored exactly as given. No rounding to cents happens here, so
                // 12.345 stays 12.345 until a caller rounds it.
                subtotal = value;
                OnPropertyChanged(nameof(Subtotal));
            }
        }

        /// <summary>
        /// Tax1, Tax2 and Tax3 are independent stored fields. Nothing in this class adds them into
        /// TaxTotal or Tax, which have their own setters.
        /// </summary>
        public double? Tax1
        {
            get
            {
                return tax1;
            }
            set
            {
                if (Equals(tax1, value))
                    return;
                tax1 = value;
                OnPropertyChanged(nameof(Tax1));
            }
        }

        public double? Tax2
        {
            get
            {
                return tax2;
            }
            set
            {
                if (Equals(tax2, value))
                    return;
                tax2 = value;
                OnPropertyChanged(nameof(Tax2));
            }
        }

        public double? Tax3
        {
            get
            {
                return tax3;
            }
            set
            {
                if (Equals(tax3, value))
                    return;
                tax3 = value;
                OnPropertyChanged(nameof(Tax3));
            }
        }

        /// <summary>
        /// Going from false to null counts as a change, because a boxed false and null are not
        /// Equal. The reverse, null to false, notifies as well.
        /// </summary>
        public bool? TaxExempt
        {
            get
            {
                return taxExempt;
            }
            set
            {
                if (Equals(taxExempt, value))
                    return;
                taxExempt = value;
                OnPropertyChanged(nameof(TaxExempt));
            }
        }

        /// <summary>
        /// Kept in memory alongside TaxExempt, but not stored. Nothing in this class keeps the two
        /// values in step.
        /// </summary>
        [NotMapped]
        public int? TaxExemptNumeric
        {
            get
            {
                return taxExemptNumeric;
            }
            set
            {
                if (Equals(taxExemptNumeric, value))
                    return;
                taxExemptNumeric = value;
                OnPropertyChanged(nameof(TaxExemptNumeric));
            }
        }

        /// <summary>
        /// Boxed doubles treat -0.0 and 0.0 as Equal. Writing -0.0 over the starting 0.0 takes the
        /// early return, so the stored value keeps its positive sign and no event is raised.
        /// </summary>
        public double? Discount
        {
            get
            {
                return discount;
            }
            set
            {
                if (Equals(discount, value))
                    return;
                discount = value;
                OnPropertyChanged(nameof(Discount));
            }
        }

        /// <summary>
        /// Split starts at 1 and accepts any int? value. The setter does not check that it agrees
        /// with SplitEvenCount or with the number of ticket details.
        /// </summary>
        public int? Split
        {
            get
            {
                return split;
            }
            set
            {
                if (Equals(split, value))
                    return;
                split = value;
                OnPropertyChanged(nameof(Split));
            }
        }

        /// <summary>
        /// Combined and CombineIsSelected are separate flags. Only Combined is stored, and neither
        /// setter updates the other.
        /// </summary>
        public bool? Combined
        {
            get
            {
                return combined;
            }
            set
            {
                if (Equals(combined, value))
                    return;
                combined = value;
                OnPropertyChanged(nameof(Combined));
            }
        }

        /// <summary>
        /// NewTicketId is a stored int? starting at 0. Setting it does not change TicketId or
        /// OriginalTicketId.
        /// </summary>
        public int? NewTicketId
        {
            get
            {
                return newTicketId;
            }
            set
            {
                if (Equals(newTicketId, value))
                    return;
                newTicketId = value;
                OnPropertyChanged(nameof(NewTicketId));
            }
        }

        /// <summary>
        /// GratuityAmount is stored as given. It is not computed from GratuityTypeID or Subtotal in
        /// this class.
        /// </summary>
        public double? GratuityAmount
        {
            get
            {
                return gratuityAmount;
            }
            set
            {
                if (Equals(gratuityAmount, value))
                    return;
                gratuityAmount = value;
                OnPropertyChanged(nameof(GratuityAmount));
            }
        }

        public bool? Bank
        {
            get
            {
                return bank;
            }
            set
            {
                if (Equals(bank, value))
                    return;
                bank = value;
                OnPropertyChanged(nameof(Bank));
            }
        }

        public int? BarTabId
        {
            get
            {
                return barTabId;
            }
            set
            {
                if (Equals(barTabId, value))
                    return;
                barTabId = value;
                OnPropertyChanged(nameof(BarTabId));
            }
        }

        /// <summary>
        /// Setting Settled does not touch SettledVisible, TimeSettled or BalanceDue. Each has its
        /// own setter and raises its own event.
        /// </summary>
        public bool? Settled
        {
            get
            {
                return settled;
            }
            set
            {
                if (Equals(settled, value))
                    return;
                settled = value;
                OnPropertyChanged(nameof(Settled));
            }
        }

        public bool? Void
        {
            get
            {
                // The getter returns the @void field, so Void on a new ticket reads false rather
                // than null.
                return @void;
            }
            set
            {
                if (Equals(@void, value))
                    return;
                @void = value;
                // nameof(Void) yields the plain string Void, which is the name bindings match
                // against. The @ on the field plays no part in it.
                OnPropertyChanged(nameof(Void));
            }
        }

        /// <summary>
        /// Setting Void, VoidUserId and VoidReasonId raises three separate events, one for each
        /// property. Nothing here groups them into a single change.
        /// </summary>
        public int? VoidUserId
        {
            get
            {
                return voidUserId;
            }
            set
            {
                if (Equals(voidUserId, value))
                    return;
                voidUserId = value;
                OnPropertyChanged(nameof(VoidUserId));
            }
        }

        public int? VoidReasonId
        {
            get
            {
                return voidReasonId;
            }
            set
            {
                if (Equals(voidReasonId, value))
                    return;
                voidReasonId = value;
                OnPropertyChanged(nameof(VoidReasonId));
            }
        }

        public string Notes
        {
            get
            {
                return notes;
            }
            set
            {
                // Ordinal comparison: a change only in letter case notifies. Null and "" are
                // different values, so switching between them notifies too.
                if (string.Equals(notes, value, StringComparison.Ordinal))
                    return;
                // The stored string is the caller's own reference. Because strings are immutable,
                // later code cannot alter the text through it.
                notes = value;
                OnPropertyChanged(nameof(Notes));
            }
        }

        /// <summary>
        /// Stored as datetime2, which holds dates that the older datetime type cannot,
        /// DateTime.MinValue included.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public DateTime? TimeDateStamp
        {
            get
            {
                return timeDateStamp;
            }
            set
            {
                // For DateTime? a null and any date differ, and two dates a single tick apart
                // differ too. Assigning DateTime.Now again a moment later therefore notifies.
                if (Equals(timeDateStamp, value))
                    return;
                timeDateStamp = value;
                OnPropertyChanged(nameof(TimeDateStamp));
            }
        }

        public int? DeliveryStatus
        {
            get
            {
                return deliveryStatus;
            }
            set
            {
                if (Equals(deliveryStatus, value))
                    return;
                deliveryStatus = value;
                OnPropertyChanged(nameof(DeliveryStatus));
            }
        }

        /// <summary>
        /// DrawerId starts at 1, and CashDrawerId also starts at 1. They are separate fields, and
        /// only DrawerId is stored.
        /// </summary>
        public int? DrawerId
        {
            get
            {
                return drawerId;
            }
            set
            {
                if (Equals(drawerId, value))
                    return;
                drawerId = value;
                OnPropertyChanged(nameof(DrawerId));
            }
        }

        /// <summary>
        /// DrawerReset, DrawerResetId and DrawerResetIdText are three separate fields. Setting the
        /// id does not format the text, and setting the flag changes neither.
        /// </summary>
        public bool? DrawerReset
        {
            get
            {
                return drawerReset;
            }
            set
            {
                if (Equals(drawerReset, value))
                    return;
                drawerReset = value;
                OnPropertyChanged(nameof(DrawerReset));
            }
        }

        public bool? Archived
        {
            get
            {
                return archived;
            }
            set
            {
                if (Equals(archived, value))
                    return;
                archived = value;
                OnPropertyChanged(nameof(Archived));
            }
        }

        /// <summary>
        /// CheckIn is a stored bool? starting false. Nothing here links it to TimeStarted or
        /// OrderStarted.
        /// </summary>
        public bool? CheckIn
        {
            get
            {
                return checkIn;
            }
            set
            {
                if (Equals(checkIn, value))
                    return;
                checkIn = value;
                OnPropertyChanged(nameof(CheckIn));
            }
        }

        public int? RefundId
        {
            get
            {
                return refundId;
            }
            set
            {
                if (Equals(refundId, value))
                    return;
                refundId = value;
                OnPropertyChanged(nameof(RefundId));
            }
        }

        /// <summary>
        /// BarTaxInc1 to BarTaxInc3 are stored doubles starting at 0.0. Nothing in this class
        /// derives them from Tax1 to Tax3.
        /// </summary>
        public double? BarTaxInc1
        {
            get
            {
                return barTaxInc1;
            }
            set
            {
                if (Equals(barTaxInc1, value))
                    return;
                barTaxInc1 = value;
                OnPropertyChanged(nameof(BarTaxInc1));
            }
        }

        public double? BarTaxInc2
        {
            get
            {
                return barTaxInc2;
            }
            set
            {
                if (Equals(barTaxInc2, value))
                    return;
                barTaxInc2 = value;
                OnPropertyChanged(nameof(BarTaxInc2));
            }
        }

        public double? BarTaxInc3
        {
            get
            {
                return barTaxInc3;
            }
            set
            {
                if (Equals(barTaxInc3, value))
                    return;
                barTaxInc3 = value;
                OnPropertyChanged(nameof(BarTaxInc3));
            }
        }

        /// <summary>
        /// Stored as an int? starting at 0. The setter accepts any integer or null.
        /// </summary>
        public int? SRMStatus
        {
            get
            {
                return sRMStatus;
            }
            set
            {
                if (Equals(sRMStatus, value))
                    return;
                sRMStatus = value;
                OnPropertyChanged(nameof(SRMStatus));
            }
        }

        public int? WebOrderId
        {
            get
            {
                return webOrderId;
            }
            set
            {
                if (Equals(webOrderId, value))
                    return;
                webOrderId = value;
                OnPropertyChanged(nameof(WebOrderId));
            }
        }

        /// <summary>
        /// Like TimeDateStamp, this column is mapped as datetime2. Its field starts at the
        /// construction time rather than null.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public DateTime? DelayOrderDateTime
        {
            get
            {
                return delayOrderDateTime;
            }
            set
            {
                if (Equals(delayOrderDateTime, value))
                    return;
                delayOrderDateTime = value;
                OnPropertyChanged(nameof(DelayOrderDateTime));
            }
        }

        /// <summary>
        /// OrderStarted and TimeStarted both start at the construction time but are separate
        /// fields. Only OrderStarted is stored and nullable; TimeStarted is NotMapped and cannot be
        /// null.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public DateTime? OrderStarted
        {
            get
            {
                return orderStarted;
            }
            set
            {
                if (Equals(orderStarted, value))
                    return;
                orderStarted = value;
                OnPropertyChanged(nameof(OrderStarted));
            }
        }

        /// <summary>
        /// DelayOrder and DelayOrderDateTime are set independently. DelayOrderDateTime already
        /// holds a date while DelayOrder is still false.
        /// </summary>
        public bool? DelayOrder
        {
            get
            {
                return delayOrder;
            }
            set
            {
                if (Equals(delayOrder, value))
                    return;
                delayOrder = value;
                OnPropertyChanged(nameof(DelayOrder));
            }
        }

        /// <summary>
        /// DeliveryCharge, DeliveryChargeText and DeliveryChargeVisible are separate. Setting the
        /// amount neither formats the text nor changes the visibility value.
        /// </summary>
        public double? DeliveryCharge
        {
            get
            {
                return deliveryCharge;
            }
            set
            {
                if (Equals(deliveryCharge, value))
                    return;
                deliveryCharge = value;
                OnPropertyChanged(nameof(DeliveryCharge));
            }
        }

        /// <summary>
        /// SurchargeAmount and SurchargeText are separate. Setting the amount leaves the text as it
        /// was.
        /// </summary>
        public double? SurchargeAmount
        {
            get
            {
                return surchargeAmount;
            }
            set
            {
                if (Equals(surchargeAmount, value))
                    return;
                surchargeAmount = value;
                OnPropertyChanged(nameof(SurchargeAmount));
            }
        }

        public int? GratuityTypeID
        {
            get
            {
                return gratuityTypeID;
            }
            set
            {
                if (Equals(gratuityTypeID, value))
                    return;
                gratuityTypeID = value;
                OnPropertyChanged(nameof(GratuityTypeID));
            }
        }

        /// <summary>
        /// LoyaltyCardId starts at 0, while the constructor creates a LoyaltyCard object. Neither
        /// setter updates the other.
        /// </summary>
        public int? LoyaltyCardId
        {
            get
            {
                return loyaltyCardId;
            }
            set
            {
                if (Equals(loyaltyCardId, value))
                    return;
                loyaltyCardId = value;
                OnPropertyChanged(nameof(LoyaltyCardId));
            }
        }

        /// <summary>
        /// LoyaltyCardBonus is stored, while LoyaltyBonusAmount further down is NotMapped. Both are
        /// double? values starting at 0.0 with no link between them here.
        /// </summary>
        public double? LoyaltyCardBonus
        {
            get
            {
                return loyaltyCardBonus;
            }
            set
            {
                if (Equals(loyaltyCardBonus, value))
                    return;
                loyaltyCardBonus = value;
                OnPropertyChanged(nameof(LoyaltyCardBonus));
            }
        }

        public int? DrawerResetId
        {
            get
            {
                return drawerResetId;
            }
            set
            {
                if (Equals(drawerResetId, value))
                    return;
                drawerResetId = value;
                OnPropertyChanged(nameof(DrawerResetId));
            }
        }

        public int? CompUserId
        {
            get
            {
                return compUserId;
            }
            set
            {
                if (Equals(compUserId, value))
                    return;
                compUserId = value;
                OnPropertyChanged(nameof(CompUserId));
            }
        }

        public int? CombineUserId
        {
            get
            {
                return combineUserId;
            }
            set
            {
                if (Equals(combineUserId, value))
                    return;
                combineUserId = value;
                OnPropertyChanged(nameof(CombineUserId));
            }
        }

        public int? SplitUserId
        {
            get
            {
                return splitUserId;
            }
            set
            {
                if (Equals(splitUserId, value))
                    return;
                splitUserId = value;
                OnPropertyChanged(nameof(SplitUserId));
            }
        }

        /// <summary>
        /// CallCenterTicketId is stored; CallCenterOrderId and IsCallCenterOrder further down are
        /// NotMapped. None of these setters reads another.
        /// </summary>
        public int? CallCenterTicketId
        {
            get
            {
                return callCenterTicketId;
            }
            set
            {
                if (Equals(callCenterTicketId, value))
                    return;
                callCenterTicketId = value;
                OnPropertyChanged(nameof(CallCenterTicketId));
            }
        }

        /// <summary>
        /// CustomerName is stored, while CustomerNameText and CustomerAccountName are NotMapped
        /// strings. Setting one does not copy into the others.
        /// </summary>
        public string CustomerName
        {
            get
            {
                return customerName;
            }
            set
            {
                if (string.Equals(customerName, value, StringComparison.Ordinal))
                    return;
                customerName = value;
                OnPropertyChanged(nameof(CustomerName));
            }
        }

        public string ThirdPartyId
        {
            get
            {
                return thirdPartyId;
            }
            set
            {
                if (string.Equals(thirdPartyId, value, StringComparison.Ordinal))
                    return;
                thirdPartyId = value;
                OnPropertyChanged(nameof(ThirdPartyId));
            }
        }

        /// <summary>
        /// A stored string compared by ordinal value. An id that differs only in letter case counts
        /// as a new value and notifies.
        /// </summary>
        public string UberEatsOrderId
        {
            get
            {
                return uberEatsOrderId;
            }
            set
            {
                if (string.Equals(uberEatsOrderId, value, StringComparison.Ordinal))
                    return;
                uberEatsOrderId = value;
                OnPropertyChanged(nameof(UberEatsOrderId));
            }
        }

        /// <summary>
        /// Guid is a value type, so == compares the 128-bit values.
        /// </summary>
        public Guid RowGuid
        {
            get
            {
                return rowGuid;
            }
            set
            {
                if (rowGuid == value)
                    return;
                rowGuid = value;
                OnPropertyChanged(nameof(RowGuid));
            }
        }

        /// <summary>
        /// Nothing in this class sets IsSynced back to false when another property changes. It
        /// holds whatever value was last assigned.
        /// </summary>
        public bool? IsSynced
        {
            get
            {
                return isSynced;
            }
            set
            {
                if (Equals(isSynced, value))
                    return;
                isSynced = value;
                OnPropertyChanged(nameof(IsSynced));
            }
        }

        /// <summary>
        /// Most properties from here on carry NotMapped. They hold display or working state and are
        /// not written with the row, so a reloaded ticket has them back at their defaults.
        /// </summary>
        [NotMapped]
        public bool? OrderDetailsButtonEnabled
        {
            get
            {
                return orderDetailsButtonEnabled;
            }
            set
            {
                if (Equals(orderDetailsButtonEnabled, value))
                    return;
                orderDetailsButtonEnabled = value;
                OnPropertyChanged(nameof(OrderDetailsButtonEnabled));
            }
        }

        /// <summary>
        /// BalanceDueText is not formatted from BalanceDue in this class. It keeps whatever string
        /// was last assigned.
        /// </summary>
        [NotMapped]
        public string BalanceDueText
        {
            get
            {
                return balanceDueText;
            }
            set
            {
                if (string.Equals(balanceDueText, value, StringComparison.Ordinal))
                    return;
                balanceDueText = value;
                OnPropertyChanged(nameof(BalanceDueText));
            }
        }

        /// <summary>
        /// IgnoreDataMember keeps this out of DataContract serialization as well as out of the
        /// database. The same applies to SettledVisible.
        /// </summary>
        [NotMapped]
        [IgnoreDataMember]
        public bool? BalanceDueVisible
        {
            get
            {
                return balanceDueVisible;
            }
            set
            {
                if (Equals(balanceDueVisible, value))
                    return;
                balanceDueVisible = value;
                OnPropertyChanged(nameof(BalanceDueVisible));
            }
        }

        [NotMapped]
        [IgnoreDataMember]
        public bool? SettledVisible
        {
            get
            {
                return settledVisible;
            }
            set
            {
                if (Equals(settledVisible, value))
                    return;
                settledVisible = value;
                OnPropertyChanged(nameof(SettledVisible));
            }
        }

        /// <summary>
        /// A NotMapped display string starting empty, compared by ordinal value like the other
        /// string properties.
        /// </summary>
        [NotMapped]
        public string Row2DescriptionText
        {
            get
            {
                return row2DescriptionText;
            }
            set
            {
                if (string.Equals(row2DescriptionText, value, StringComparison.Ordinal))
                    return;
                row2DescriptionText = value;
                OnPropertyChanged(nameof(Row2DescriptionText));
            }
        }

        /// <summary>
        /// OrderId is NotMapped and separate from TicketId. OrderIdText is not derived from it
        /// here.
        /// </summary>
        [NotMapped]
        public int? OrderId
        {
            get
            {
                return orderId;
            }
            set
            {
                if (Equals(orderId, value))
                    return;
                orderId = value;
                OnPropertyChanged(nameof(OrderId));
            }
        }

        [NotMapped]
        public string OrderIdText
        {
            get
            {
                return orderIdText;
            }
            set
            {
                if (string.Equals(orderIdText, value, StringComparison.Ordinal))
                    return;
                orderIdText = value;
                OnPropertyChanged(nameof(OrderIdText));
            }
        }

        /// <summary>
        /// Held as plain text starting empty. The setter does not check that it names a valid
        /// color.
        /// </summary>
        [NotMapped]
        public string SummaryForegroundColor
        {
            get
            {
                return summaryForegroundColor;
            }
            set
            {
                if (string.Equals(summaryForegroundColor, value, StringComparison.Ordinal))
                    return;
                summaryForegroundColor = value;
                OnPropertyChanged(nameof(SummaryForegroundColor));
            }
        }

        [NotMapped]
        public string DrawerResetIdText
        {
            get
            {
                return drawerResetIdText;
            }
            set
            {
                if (string.Equals(drawerResetIdText, value, StringComparison.Ordinal))
                    return;
                drawerResetIdText = value;
                OnPropertyChanged(nameof(DrawerResetIdText));
            }
        }

        /// <summary>
        /// UserNameFirstLastInitial, UserNameFull and UserNameFirst are three independent strings.
        /// None of them is derived from UserId in this class.
        /// </summary>
        [NotMapped]
        public string UserNameFirstLastInitial
        {
            get
            {
                return userNameFirstLastInitial;
            }
            set
            {
                if (string.Equals(userNameFirstLastInitial, value, StringComparison.Ordinal))
                    return;
                userNameFirstLastInitial = value;
                OnPropertyChanged(nameof(UserNameFirstLastInitial));
            }
        }

        [NotMapped]
        public string UserNameFull
        {
            get
            {
                return userNameFull;
            }
            set
            {
                if (string.Equals(userNameFull, value, StringComparison.Ordinal))
                    return;
                userNameFull = value;
                OnPropertyChanged(nameof(UserNameFull));
            }
        }

        [NotMapped]
        public string UserNameFirst
        {
            get
            {
                return userNameFirst;
            }
            set
            {
                if (string.Equals(userNameFirst, value, StringComparison.Ordinal))
                    return;
                userNameFirst = value;
                OnPropertyChanged(nameof(UserNameFirst));
            }
        }

        /// <summary>
        /// CallCenterOrderId is NotMapped. Setting it does not change the stored
        /// CallCenterTicketId.
        /// </summary>
        [NotMapped]
        public int? CallCenterOrderId
        {
            get
            {
                return callCenterOrderId;
            }
            set
            {
                if (Equals(callCenterOrderId, value))
                    return;
                callCenterOrderId = value;
                OnPropertyChanged(nameof(CallCenterOrderId));
            }
        }

        /// <summary>
        /// Written both by callers and by the AgeVerificationLog setter. A later log assignment
        /// overwrites any text set directly here.
        /// </summary>
        [NotMapped]
        public string AgeVerificationText
        {
            get
            {
                return ageVerificationText;
            }
            set
            {
                if (string.Equals(ageVerificationText, value, StringComparison.Ordinal))
                    return;
                ageVerificationText = value;
                OnPropertyChanged(nameof(AgeVerificationText));
            }
        }

        /// <summary>
        /// Setting this also rebuilds AgeVerificationText. An example of the result is
        /// "&lt;method&gt; 3/14/1990 (&lt;AgeVerified&gt;)", where the date comes from
        /// Strings.FormatDateTime ShortDate and follows the current culture.
        /// </summary>
        [NotMapped]
        public AgeVerificationLog AgeVerificationLog
        {
            get
            {
                return _ageVerificationLog;
            }
            set
            {
                // object.Equals on a reference type compares references unless AgeVerificationLog
                // overrides Equals. Assigning a different instance with the same contents
                // therefore still rebuilds the text.
                if (Equals(_ageVerificationLog, value))
                    return;
                try
                {
                    // The field is assigned before anything that can throw. If the lines below
                    // fail, the new value is kept, but AgeVerificationText keeps its old text and
                    // no PropertyChanged is raised for AgeVerificationLog.
                    _ageVerificationLog = value;
                    // Assigning null, or a log whose AgeVerificationMethod is null, throws here.
                    // The exception is caught below and only logged.
                    if (this.AgeVerificationLog.AgeVerificationMethod.AgeVerificationMethod1 != null)
                    {
                        // The appended space separates the method text from the date. If
                        // AgeVerificationMethod1 renders as an empty string, the finished text
                        // still begins with that space.
                        AgeVerificationText = this.AgeVerificationLog.AgeVerificationMethod.AgeVerificationMethod1 + " ";
                        // A null Birthdate is formatted as the default DateTime instead of being
                        // left blank.
                        AgeVerificationText = AgeVerificationText + Strings.FormatDateTime(this.AgeVerificationLog.Birthdate.GetValueOrDefault(), DateFormat.ShortDate);
                        // Each of these three assignments raises its own AgeVerificationText
                        // change, so bound screens briefly see the partial strings.
                        AgeVerificationText = AgeVerificationText + " (" + this.AgeVerificationLog.AgeVerified + ")";
                    }
                    else
                    {
                        // Clears the text so that a log without a method never shows an earlier
                        // verification.
                        AgeVerificationText = "";
                    }
                    // Raised only after AgeVerificationText is final. A handler that reads the
                    // text at this point sees the finished string.
                    OnPropertyChanged(nameof(AgeVerificationLog));
                }
                catch (Exception ex)
                {
                    // No exception leaves this setter. A caller such as the constructor carries on
                    // with its next statement, with the new log already stored.
                    ErrorLog.WriteErrorLog(ex);
                }
            }
        }

        [NotMapped]
        public string OrderHeaderText
        {
            get
            {
                return orderHeaderText;
            }
            set
            {
                if (string.Equals(orderHeaderText, value, StringComparison.Ordinal))
                    return;
                orderHeaderText = value;
                OnPropertyChanged(nameof(OrderHeaderText));
            }
        }

        /// <summary>
        /// NotMapped int? starting at 0. Setting it does not change DeliveryCharge or
        /// DeliveryChargeText.
        /// </summary>
        [NotMapped]
        public int? DeliveryZoneId
        {
            get
            {
                return deliveryZoneId;
            }
            set
            {
                if (Equals(deliveryZoneId, value))
                    return;
                deliveryZoneId = value;
                OnPropertyChanged(nameof(DeliveryZoneId));
            }
        }

        [NotMapped]
        public string DeliveryChargeText
        {
            get
            {
                return deliveryChargeText;
            }
            set
            {
                if (string.Equals(deliveryChargeText, value, StringComparison.Ordinal))
                    return;
                deliveryChargeText = value;
                OnPropertyChanged(nameof(DeliveryChargeText));
            }
        }

        /// <summary>
        /// The setter stores any integer. It compares with Equals like the other int? properties,
        /// so null to 0 notifies.
        /// </summary>
        [NotMapped]
        public int? DeliveryChargeVisible
        {
            get
            {
                return deliveryChargeVisible;
            }
            set
            {
                if (Equals(deliveryChargeVisible, value))
                    return;
                deliveryChargeVisible = value;
                OnPropertyChanged(nameof(DeliveryChargeVisible));
            }
        }

        /// <summary>
        /// OrderTypeIconData and OrderTypeIcon are separate strings. Neither setter reads the other
        /// or the OrderType object.
        /// </summary>
        [NotMapped]
        public string OrderTypeIconData
        {
            get
            {
                return orderTypeIconData;
            }
            set
            {
                if (string.Equals(orderTypeIconData, value, StringComparison.Ordinal))
                    return;
                orderTypeIconData = value;
                OnPropertyChanged(nameof(OrderTypeIconData));
            }
        }

        [NotMapped]
        public string OrderTypeText
        {
            get
            {
                return orderTypeText;
            }
            set
            {
                if (string.Equals(orderTypeText, value, StringComparison.Ordinal))
                    return;
                orderTypeText = value;
                OnPropertyChanged(nameof(OrderTypeText));
            }
        }

        [NotMapped]
        public string OrderTypeTextLCDDisplay
        {
            get
            {
                return orderTypeTextLCDDisplay;
            }
            set
            {
                if (string.Equals(orderTypeTextLCDDisplay, value, StringComparison.Ordinal))
                    return;
                orderTypeTextLCDDisplay = value;
                OnPropertyChanged(nameof(OrderTypeTextLCDDisplay));
            }
        }

        /// <summary>
        /// Equality here is by reference unless OrderType overrides Equals. Changing it does not
        /// update OrderTypeId, OrderTypeText, OrderTypeTextLCDDisplay or OrderTypeIcon.
        /// </summary>
        [NotMapped]
        public OrderType OrderType
        {
            get
            {
                return orderType;
            }
            set
            {
                if (Equals(orderType, value))
                    return;
                orderType = value;
                OnPropertyChanged(nameof(OrderType));
            }
        }

        [NotMapped]
        public string SeatingChartText
        {
            get
            {
                return seatingChartText;
            }
            set
            {
                if (string.Equals(seatingChartText, value, StringComparison.Ordinal))
                    return;
                seatingChartText = value;
                OnPropertyChanged(nameof(SeatingChartText));
            }
        }

        /// <summary>
        /// OrderTotal, OrderTotalRounded and OrderTotalText are three separate fields, and no
        /// rounding or formatting happens in these setters. Setting OrderTotal to 10.456, for
        /// example, leaves OrderTotalRounded at its previous value.
        /// </summary>
        [NotMapped]
        public double? OrderTotal
        {
            get
            {
                return orderTotal;
            }
            set
            {
                if (Equals(orderTotal, value))
                    return;
                orderTotal = value;
                OnPropertyChanged(nameof(OrderTotal));
            }
        }

        [NotMapped]
        public double? OrderTotalRounded
        {
            get
            {
                return orderTotalRounded;
            }
            set
            {
                if (Equals(orderTotalRounded, value))
                    return;
                orderTotalRounded = value;
                OnPropertyChanged(nameof(OrderTotalRounded));
            }
        }

        [NotMapped]
        public string OrderTotalText
        {
            get
            {
                return orderTotalText;
            }
            set
            {
                if (string.Equals(orderTotalText, value, StringComparison.Ordinal))
                    return;
                orderTotalText = value;
                OnPropertyChanged(nameof(OrderTotalText));
            }
        }

        /// <summary>
        /// SubtotalBar is NotMapped and separate from the stored Subtotal. Neither setter adjusts
        /// the other.
        /// </summary>
        [NotMapped]
        public double? SubtotalBar
        {
            get
            {
                return subtotalBar;
            }
            set
            {
                if (Equals(subtotalBar, value))
                    return;
                subtotalBar = value;
                OnPropertyChanged(nameof(SubtotalBar));
            }
        }

        /// <summary>
        /// TaxTotal is not summed from Tax1, Tax2 and Tax3 here. A caller sets it directly.
        /// </summary>
        [NotMapped]
        public double? TaxTotal
        {
            get
            {
                return taxTotal;
            }
            set
            {
                if (Equals(taxTotal, value))
                    return;
                taxTotal = value;
                OnPropertyChanged(nameof(TaxTotal));
            }
        }

        [NotMapped]
        public string SurchargeText
        {
            get
            {
                return surchargeText;
            }
            set
            {
                if (string.Equals(surchargeText, value, StringComparison.Ordinal))
                    return;
                surchargeText = value;
                OnPropertyChanged(nameof(SurchargeText));
            }
        }

        /// <summary>
        /// Replacing any child object or collection notifies only this property. Bindings attached
        /// to members of the old instance keep watching the old one.
        /// </summary>
        [NotMapped]
        public BarTab BarTab
        {
            get
            {
                return barTab;
            }
            set
            {
                if (Equals(barTab, value))
                    return;
                barTab = value;
                OnPropertyChanged(nameof(BarTab));
            }
        }

        /// <summary>
        /// VoidReasonText is not looked up from VoidReasonId here. It stays empty until assigned.
        /// </summary>
        [NotMapped]
        public string VoidReasonText
        {
            get
            {
                return voidReasonText;
            }
            set
            {
                if (string.Equals(voidReasonText, value, StringComparison.Ordinal))
                    return;
                voidReasonText = value;
                OnPropertyChanged(nameof(VoidReasonText));
            }
        }

        [NotMapped]
        public string VoidUserNameFirstLastInitial
        {
            get
            {
                return voidUserNameFirstLastInitial;
            }
            set
            {
                if (string.Equals(voidUserNameFirstLastInitial, value, StringComparison.Ordinal))
                    return;
                voidUserNameFirstLastInitial = value;
                OnPropertyChanged(nameof(VoidUserNameFirstLastInitial));
            }
        }

        [NotMapped]
        public string WebPaymentMethod
        {
            get
            {
                return webPaymentMethod;
            }
            set
            {
                if (string.Equals(webPaymentMethod, value, StringComparison.Ordinal))
                    return;
                webPaymentMethod = value;
                OnPropertyChanged(nameof(WebPaymentMethod));
            }
        }

        /// <summary>
        /// CurrentOrderGuid is a string, so comparison is by exact characters. An upper-case and a
        /// lower-case rendering of the same Guid count as different values and notify.
        /// </summary>
        [NotMapped]
        public string CurrentOrderGuid
        {
            get
            {
                return currentOrderGuid;
            }
            set
            {
                if (string.Equals(currentOrderGuid, value, StringComparison.Ordinal))
                    return;
                currentOrderGuid = value;
                OnPropertyChanged(nameof(CurrentOrderGuid));
            }
        }

        [NotMapped]
        public int? CurrentGuestId
        {
            get
            {
                return currentGuestId;
            }
            set
            {
                if (Equals(currentGuestId, value))
                    return;
                currentGuestId = value;
                OnPropertyChanged(nameof(CurrentGuestId));
            }
        }

        [NotMapped]
        public bool? IsRecall
        {
            get
            {
                return isRecall;
            }
            set
            {
                if (Equals(isRecall, value))
                    return;
                isRecall = value;
                OnPropertyChanged(nameof(IsRecall));
            }
        }

        /// <summary>
        /// TransferServerId and ServerId are separate NotMapped ids. Setting one does not copy into
        /// the other.
        /// </summary>
        [NotMapped]
        public int? TransferServerId
        {
            get
            {
                return transferServerId;
            }
            set
            {
                if (Equals(transferServerId, value))
                    return;
                transferServerId = value;
                OnPropertyChanged(nameof(TransferServerId));
            }
        }

        [NotMapped]
        public ObservableCollection<PrepAlertType> PrepAlerts
        {
            get
            {
                return prepAlerts;
            }
            set
            {
                // ObservableCollection compares by reference. A replacement holding the same items
                // is still a different instance and always notifies.
                if (Equals(prepAlerts, value))
                    return;
                prepAlerts = value;
                OnPropertyChanged(nameof(PrepAlerts));
            }
        }

        [NotMapped]
        public bool? PrintLargeTicketIdAtBottom
        {
            get
            {
                return printLargeTicketIdAtBottom;
            }
            set
            {
                if (Equals(printLargeTicketIdAtBottom, value))
                    return;
                printLargeTicketIdAtBottom = value;
                OnPropertyChanged(nameof(PrintLargeTicketIdAtBottom));
            }
        }

        [NotMapped]
        public string EditCustomerButtonText
        {
            get
            {
                return editCustomerButtonText;
            }
            set
            {
                if (string.Equals(editCustomerButtonText, value, StringComparison.Ordinal))
                    return;
                editCustomerButtonText = value;
                OnPropertyChanged(nameof(EditCustomerButtonText));
            }
        }

        [NotMapped]
        public bool? ChangeSeatingChartButtonEnabled
        {
            get
            {
                return changeSeatingChartButtonEnabled;
            }
            set
            {
                if (Equals(changeSeatingChartButtonEnabled, value))
                    return;
                changeSeatingChartButtonEnabled = value;
                OnPropertyChanged(nameof(ChangeSeatingChartButtonEnabled));
            }
        }

        /// <summary>
        /// GiftCard equality is by reference unless GiftCard overrides Equals. Assigning a
        /// different card object notifies even when its contents match.
        /// </summary>
        [NotMapped]
        public GiftCard GiftCard
        {
            get
            {
                return giftCard;
            }
            set
            {
                if (Equals(giftCard, value))
                    return;
                giftCard = value;
                OnPropertyChanged(nameof(GiftCard));
            }
        }

        [NotMapped]
        public double? LoyaltyBonusAmount
        {
            get
            {
                return loyaltyBonusAmount;
            }
            set
            {
                if (Equals(loyaltyBonusAmount, value))
                    return;
                loyaltyBonusAmount = value;
                OnPropertyChanged(nameof(LoyaltyBonusAmount));
            }
        }

        [NotMapped]
        public LoyaltyCard LoyaltyCard
        {
            get
            {
                return loyaltyCard;
            }
            set
            {
                if (Equals(loyaltyCard, value))
                    return;
                loyaltyCard = value;
                OnPropertyChanged(nameof(LoyaltyCard));
            }
        }

        /// <summary>
        /// StartedDateText, StartedTimeText and TimeStartedText are not computed from TimeStarted
        /// or OrderStarted in this class. Each holds the string last assigned.
        /// </summary>
        [NotMapped]
        public string StartedDateText
        {
            get
            {
                return startedDateText;
            }
            set
            {
                if (string.Equals(startedDateText, value, StringComparison.Ordinal))
                    return;
                startedDateText = value;
                OnPropertyChanged(nameof(StartedDateText));
            }
        }

        [NotMapped]
        public string StartedTimeText
        {
            get
            {
                return startedTimeText;
            }
            set
            {
                if (string.Equals(startedTimeText, value, StringComparison.Ordinal))
                    return;
                startedTimeText = value;
                OnPropertyChanged(nameof(StartedTimeText));
            }
        }

        [NotMapped]
        public string LastUpdateTimeText
        {
            get
            {
                return lastUpdateTimeText;
            }
            set
            {
                if (string.Equals(lastUpdateTimeText, value, StringComparison.Ordinal))
                    return;
                lastUpdateTimeText = value;
                OnPropertyChanged(nameof(LastUpdateTimeText));
            }
        }

        [NotMapped]
        public string CustomerNameText
        {
            get
            {
                return customerNameText;
            }
            set
            {
                if (string.Equals(customerNameText, value, StringComparison.Ordinal))
                    return;
                customerNameText = value;
                OnPropertyChanged(nameof(CustomerNameText));
            }
        }

        [NotMapped]
        public string DelayOrderButtonCaption
        {
            get
            {
                return delayOrderButtonCaption;
            }
            set
            {
                if (string.Equals(delayOrderButtonCaption, value, StringComparison.Ordinal))
                    return;
                delayOrderButtonCaption = value;
                OnPropertyChanged(nameof(DelayOrderButtonCaption));
            }
        }

        /// <summary>
        /// CombineIsSelected is a NotMapped flag. It does not change the stored Combined value.
        /// </summary>
        [NotMapped]
        public bool? CombineIsSelected
        {
            get
            {
                return combineIsSelected;
            }
            set
            {
                if (Equals(combineIsSelected, value))
                    return;
                combineIsSelected = value;
                OnPropertyChanged(nameof(CombineIsSelected));
            }
        }

        [NotMapped]
        public string AddEditNameButtonText
        {
            get
            {
                return addEditNameButtonText;
            }
            set
            {
                if (string.Equals(addEditNameButtonText, value, StringComparison.Ordinal))
                    return;
                addEditNameButtonText = value;
                OnPropertyChanged(nameof(AddEditNameButtonText));
            }
        }

        /// <summary>
        /// StoreId and MerchantId are strings, so a value with leading zeros such as "007" differs
        /// from "7" and notifies.
        /// </summary>
        [NotMapped]
        public string StoreId
        {
            get
            {
                return storeId;
            }
            set
            {
                if (string.Equals(storeId, value, StringComparison.Ordinal))
                    return;
                storeId = value;
                OnPropertyChanged(nameof(StoreId));
            }
        }

        [NotMapped]
        public string MerchantId
        {
            get
            {
                return merchantId;
            }
            set
            {
                if (string.Equals(merchantId, value, StringComparison.Ordinal))
                    return;
                merchantId = value;
                OnPropertyChanged(nameof(MerchantId));
            }
        }

        [NotMapped]
        public bool? CallCenterOrderUpdated
        {
            get
            {
                return callCenterOrderUpdated;
            }
            set
            {
                if (Equals(callCenterOrderUpdated, value))
                    return;
                callCenterOrderUpdated = value;
                OnPropertyChanged(nameof(CallCenterOrderUpdated));
            }
        }

        [NotMapped]
        public bool? IsCallCenterOrder
        {
            get
            {
                return isCallCenterOrder;
            }
            set
            {
                if (Equals(isCallCenterOrder, value))
                    return;
                isCallCenterOrder = value;
                OnPropertyChanged(nameof(IsCallCenterOrder));
            }
        }

        /// <summary>
        /// CashierUserId is NotMapped and separate from the stored UserId. Neither setter reads the
        /// other.
        /// </summary>
        [NotMapped]
        public int? CashierUserId
        {
            get
            {
                return cashierUserId;
            }
            set
            {
                if (Equals(cashierUserId, value))
                    return;
                cashierUserId = value;
                OnPropertyChanged(nameof(CashierUserId));
            }
        }

        /// <summary>
        /// BalanceDue is not computed from Total and PaymentsReceived here. For example, with Total
        /// at 20.0 and PaymentsReceived at 5.0, it keeps its last assigned value until a caller
        /// writes 15.0.
        /// </summary>
        [NotMapped]
        public double? BalanceDue
        {
            get
            {
                return balanceDue;
            }
            set
            {
                if (Equals(balanceDue, value))
                    return;
                balanceDue = value;
                OnPropertyChanged(nameof(BalanceDue));
            }
        }

        [NotMapped]
        public string OrderTypeIcon
        {
            get
            {
                return orderTypeIcon;
            }
            set
            {
                if (string.Equals(orderTypeIcon, value, StringComparison.Ordinal))
                    return;
                orderTypeIcon = value;
                OnPropertyChanged(nameof(OrderTypeIcon));
            }
        }

        [NotMapped]
        public string SummaryHeaderBackground
        {
            get
            {
                return summaryHeaderBackground;
            }
            set
            {
                if (string.Equals(summaryHeaderBackground, value, StringComparison.Ordinal))
                    return;
                summaryHeaderBackground = value;
                OnPropertyChanged(nameof(SummaryHeaderBackground));
            }
        }

        /// <summary>
        /// ServerId is NotMapped, and ServerNameText is not derived from it in this class.
        /// </summary>
        [NotMapped]
        public int? ServerId
        {
            get
            {
                return serverId;
            }
            set
            {
                if (Equals(serverId, value))
                    return;
                serverId = value;
                OnPropertyChanged(nameof(ServerId));
            }
        }

        [NotMapped]
        public string ServerNameText
        {
            get
            {
                return serverNameText;
            }
            set
            {
                if (string.Equals(serverNameText, value, StringComparison.Ordinal))
                    return;
                serverNameText = value;
                OnPropertyChanged(nameof(ServerNameText));
            }
        }

        /// <summary>
        /// Non-nullable DateTime, boxed for Equals. Two values with the same ticks are equal even
        /// if their Kind differs.
        /// </summary>
        [NotMapped]
        public DateTime TimeStarted
        {
            get
            {
                return timeStarted;
            }
            set
            {
                // Writes of DateTime.Now made at different moments differ in ticks, so repeated
                // writes usually notify each time.
                if (Equals(timeStarted, value))
                    return;
                timeStarted = value;
                OnPropertyChanged(nameof(TimeStarted));
            }
        }

        [NotMapped]
        public string TimeStartedText
        {
            get
            {
                return timeStartedText;
            }
            set
            {
                if (string.Equals(timeStartedText, value, StringComparison.Ordinal))
                    return;
                timeStartedText = value;
                OnPropertyChanged(nameof(TimeStartedText));
            }
        }

        /// <summary>
        /// Tax is a separate NotMapped double. It is not tied to Tax1, Tax2, Tax3 or TaxTotal in
        /// this class.
        /// </summary>
        [NotMapped]
        public double? Tax
        {
            get
            {
                return tax;
            }
            set
            {
                if (Equals(tax, value))
                    return;
                tax = value;
                OnPropertyChanged(nameof(Tax));
            }
        }

        [NotMapped]
        public double? TotalCash
        {
            get
            {
                return totalCash;
            }
            set
            {
                if (Equals(totalCash, value))
                    return;
                totalCash = value;
                OnPropertyChanged(nameof(TotalCash));
            }
        }

        /// <summary>
        /// Total, TotalCash and OrderTotal are three separate fields. Setting one leaves the others
        /// unchanged.
        /// </summary>
        [NotMapped]
        public double? Total
        {
            get
            {
                return total;
            }
            set
            {
                if (Equals(total, value))
                    return;
                total = value;
                OnPropertyChanged(nameof(Total));
            }
        }

        [NotMapped]
        public bool? StayOnOrderEntryScreen
        {
            get
            {
                return stayOnOrderEntryScreen;
            }
            set
            {
                if (Equals(stayOnOrderEntryScreen, value))
                    return;
                stayOnOrderEntryScreen = value;
                OnPropertyChanged(nameof(StayOnOrderEntryScreen));
            }
        }

        /// <summary>
        /// CashDrawerId starts at 1 like DrawerId, but only DrawerId is stored. A reloaded ticket
        /// therefore has CashDrawerId back at 1.
        /// </summary>
        [NotMapped]
        public int? CashDrawerId
        {
            get
            {
                return cashDrawerId;
            }
            set
            {
                if (Equals(cashDrawerId, value))
                    return;
                cashDrawerId = value;
                OnPropertyChanged(nameof(CashDrawerId));
            }
        }

        [NotMapped]
        public bool? QuickServe
        {
            get
            {
                return quickServe;
            }
            set
            {
                if (Equals(quickServe, value))
                    return;
                quickServe = value;
                OnPropertyChanged(nameof(QuickServe));
            }
        }

        /// <summary>
        /// PaymentsReceived and PaymentsReceivedText are separate. The amount is not formatted into
        /// the text here.
        /// </summary>
        [NotMapped]
        public double? PaymentsReceived
        {
            get
            {
                return paymentsReceived;
            }
            set
            {
                if (Equals(paymentsReceived, value))
                    return;
                paymentsReceived = value;
                OnPropertyChanged(nameof(PaymentsReceived));
            }
        }

        [NotMapped]
        public string PaymentsReceivedText
        {
            get
            {
                return paymentsReceivedText;
            }
            set
            {
                if (string.Equals(paymentsReceivedText, value, StringComparison.Ordinal))
                    return;
                paymentsReceivedText = value;
                OnPropertyChanged(nameof(PaymentsReceivedText));
            }
        }

        [NotMapped]
        public bool? AutoPrintReceipt
        {
            get
            {
                return autoPrintReceipt;
            }
            set
            {
                if (Equals(autoPrintReceipt, value))
                    return;
                autoPrintReceipt = value;
                OnPropertyChanged(nameof(AutoPrintReceipt));
            }
        }

        [NotMapped]
        public bool? AllowRecallEnabled
        {
            get
            {
                return allowRecallEnabled;
            }
            set
            {
                if (Equals(allowRecallEnabled, value))
                    return;
                allowRecallEnabled = value;
                OnPropertyChanged(nameof(AllowRecallEnabled));
            }
        }

        /// <summary>
        /// AllowSettleEnabled and AllowRecallEnabled are plain flags starting false. Their setters
        /// do not look at Settled or IsRecall.
        /// </summary>
        [NotMapped]
        public bool? AllowSettleEnabled
        {
            get
            {
                return allowSettleEnabled;
            }
            set
            {
                if (Equals(allowSettleEnabled, value))
                    return;
                allowSettleEnabled = value;
                OnPropertyChanged(nameof(AllowSettleEnabled));
            }
        }

        [NotMapped]
        public ObservableCollection<OrderNote> OrderNotes
        {
            get
            {
                return orderNotes;
            }
            set
            {
                // Replacing the collection notifies OrderNotes once. Items already inside the old
                // collection are not copied across.
                if (Equals(orderNotes, value))
                    return;
                orderNotes = value;
                OnPropertyChanged(nameof(OrderNotes));
            }
        }

        [NotMapped]
        public string StoreName
        {
            get
            {
                return storeName;
            }
            set
            {
                if (string.Equals(storeName, value, StringComparison.Ordinal))
                    return;
                storeName = value;
                OnPropertyChanged(nameof(StoreName));
            }
        }

        [NotMapped]
        public bool? PosReceived
        {
            get
            {
                return posReceived;
            }
            set
            {
                if (Equals(posReceived, value))
                    return;
                posReceived = value;
                OnPropertyChanged(nameof(PosReceived));
            }
        }

        /// <summary>
        /// PosOrderID is NotMapped and independent of TicketId and OrderId.
        /// </summary>
        [NotMapped]
        public int? PosOrderID
        {
            get
            {
                return posOrderID;
            }
            set
            {
                if (Equals(posOrderID, value))
                    return;
                posOrderID = value;
                OnPropertyChanged(nameof(PosOrderID));
            }
        }

        /// <summary>
        /// OrderStatus and OrderUpdated are separate NotMapped values. Setting the status does not
        /// mark the order as updated.
        /// </summary>
        [NotMapped]
        public int? OrderStatus
        {
            get
            {
                return orderStatus;
            }
            set
            {
                if (Equals(orderStatus, value))
                    return;
                orderStatus = value;
                OnPropertyChanged(nameof(OrderStatus));
            }
        }

        [NotMapped]
        public bool? OrderUpdated
        {
            get
            {
                return orderUpdated;
            }
            set
            {
                if (Equals(orderUpdated, value))
                    return;
                orderUpdated = value;
                OnPropertyChanged(nameof(OrderUpdated));
            }
        }

        /// <summary>
        /// Assigning a new list here replaces the instance registered in the constructor.
        /// Cross-thread binding locking does not follow it to the new list. The same holds for
        /// PrepTicketLog, Transactions, DiscountsLog, OrderNotes and PrepAlerts.
        /// </summary>
        [NotMapped]
        public List<TicketDetail> TicketDetails
        {
            get
            {
                // The getter returns the live list. A caller that adds or removes items changes
                // this ticket's contents without any PropertyChanged being raised.
                return ticketDetails;
            }
            set
            {
                if (Equals(ticketDetails, value))
                    return;
                ticketDetails = value;
                OnPropertyChanged(nameof(TicketDetails));
            }
        }

        /// <summary>
        /// Customer equality is by reference unless Customer overrides Equals. Swapping in another
        /// object notifies once, and the previous object is no longer referenced by this ticket.
        /// </summary>
        [NotMapped]
        public Customer Customer
        {
            get
            {
                return customer;
            }
            set
            {
                if (Equals(customer, value))
                    return;
                customer = value;
                OnPropertyChanged(nameof(Customer));
            }
        }

        [NotMapped]
        public CustomerDetail CustomerDetails
        {
            get
            {
                return customerDetails;
            }
            set
            {
                if (Equals(customerDetails, value))
                    return;
                customerDetails = value;
                OnPropertyChanged(nameof(CustomerDetails));
            }
        }

        [NotMapped]
        public List<PrepTicket> PrepTickets
        {
            get
            {
                return prepTickets;
            }
            set
            {
                if (Equals(prepTickets, value))
                    return;
                prepTickets = value;
                OnPropertyChanged(nameof(PrepTickets));
            }
        }

        /// <summary>
        /// This property shares its name with the PrepTicketLog element type, so inside this class
        /// the name refers to the property, while generic arguments refer to the type.
        /// </summary>
        [NotMapped]
        public List<PrepTicketLog> PrepTicketLog
        {
            get
            {
                return prepTicketLog;
            }
            set
            {
                if (Equals(prepTicketLog, value))
                    return;
                prepTicketLog = value;
                OnPropertyChanged(nameof(PrepTicketLog));
            }
        }

        [NotMapped]
        public List<RemoteDisplayLog> RemoteDisplayLog
        {
            get
            {
                return remoteDisplayLog;
            }
            set
            {
                if (Equals(remoteDisplayLog, value))
                    return;
                remoteDisplayLog = value;
                OnPropertyChanged(nameof(RemoteDisplayLog));
            }
        }

        /// <summary>
        /// Transactions holds the live list the constructor registered. A list assigned here later
        /// replaces that instance for every caller that reads the property afterwards.
        /// </summary>
        [NotMapped]
        public List<Transaction> Transactions
        {
            get
            {
                return transactions;
            }
            set
            {
                if (Equals(transactions, value))
                    return;
                transactions = value;
                OnPropertyChanged(nameof(Transactions));
            }
        }

        [NotMapped]
        public int? RewardsPoints
        {
            get
            {
                return rewardsPoints;
            }
            set
            {
                if (Equals(rewardsPoints, value))
                    return;
                rewardsPoints = value;
                OnPropertyChanged(nameof(RewardsPoints));
            }
        }

        /// <summary>
        /// PaymentMethod is an int? starting at 0. PaymentMethodDescription and PaymentAmount are
        /// separate values that its setter does not update.
        /// </summary>
        [NotMapped]
        public int? PaymentMethod
        {
            get
            {
                return paymentMethod;
            }
            set
            {
                if (Equals(paymentMethod, value))
                    return;
                paymentMethod = value;
                OnPropertyChanged(nameof(PaymentMethod));
            }
        }

        [NotMapped]
        public double? PaymentAmount
        {
            get
            {
                return paymentAmount;
            }
            set
            {
                if (Equals(paymentAmount, value))
                    return;
                paymentAmount = value;
                OnPropertyChanged(nameof(PaymentAmount));
            }
        }

        [NotMapped]
        public string PaymentMethodDescription
        {
            get
            {
                return paymentMethodDescription;
            }
            set
            {
                if (string.Equals(paymentMethodDescription, value, StringComparison.Ordinal))
                    return;
                paymentMethodDescription = value;
                OnPropertyChanged(nameof(PaymentMethodDescription));
            }
        }

        /// <summary>
        /// Receipt is a NotMapped string starting empty. The setter stores it unchanged, whatever
        /// its length.
        /// </summary>
        [NotMapped]
        public string Receipt
        {
            get
            {
                return receipt;
            }
            set
            {
                if (string.Equals(receipt, value, StringComparison.Ordinal))
                    return;
                receipt = value;
                OnPropertyChanged(nameof(Receipt));
            }
        }

        [NotMapped]
        public string Decoder
        {
            get
            {
                return decoder;
            }
            set
            {
                if (string.Equals(decoder, value, StringComparison.Ordinal))
                    return;
                decoder = value;
                OnPropertyChanged(nameof(Decoder));
            }
        }

        /// <summary>
        /// As with the other lists, the getter returns the live instance, so edits through it raise
        /// no PropertyChanged.
        /// </summary>
        [NotMapped]
        public List<DiscountsLog> DiscountsLog
        {
            get
            {
                return discountsLog;
            }
            set
            {
                if (Equals(discountsLog, value))
                    return;
                discountsLog = value;
                OnPropertyChanged(nameof(DiscountsLog));
            }
        }

        /// <summary>
        /// RewardsCard and RewardsPoints are separate. Setting the card object does not change the
        /// point count.
        /// </summary>
        [NotMapped]
        public RewardsCard RewardsCard
        {
            get
            {
                return rewardsCard;
            }
            set
            {
                if (Equals(rewardsCard, value))
                    return;
                rewardsCard = value;
                OnPropertyChanged(nameof(RewardsCard));
            }
        }

        /// <summary>
        /// As a double?, a count such as 3 is held as 3.0. The setter also accepts fractional
        /// values such as 2.5 and stores them unchanged.
        /// </summary>
        [NotMapped]
        public double? SplitEvenCount
        {
            get
            {
                return splitEvenCount;
            }
            set
            {
                if (Equals(splitEvenCount, value))
                    return;
                splitEvenCount = value;
                OnPropertyChanged(nameof(SplitEvenCount));
            }
        }

        /// <summary>
        /// CustomerGuid and CustomerDetailsGuid are strings, not Guid values. Nothing here checks
        /// that they parse as Guids or match the Customer objects.
        /// </summary>
        [NotMapped]
        public string CustomerGuid
        {
            get
            {
                return customerGuid;
            }
            set
            {
                if (string.Equals(customerGuid, value, StringComparison.Ordinal))
                    return;
                customerGuid = value;
                OnPropertyChanged(nameof(CustomerGuid));
            }
        }

        [NotMapped]
        public string CustomerDetailsGuid
        {
            get
            {
                return customerDetailsGuid;
            }
            set
            {
                if (string.Equals(customerDetailsGuid, value, StringComparison.Ordinal))
                    return;
                customerDetailsGuid = value;
                OnPropertyChanged(nameof(CustomerDetailsGuid));
            }
        }

        /// <summary>
        /// A NotMapped flag starting false. Setting it does not change CustomerAccountName.
        /// </summary>
        [NotMapped]
        public bool? CustomerAccountSignatureSlip
        {
            get
            {
                return customerAccountSignatureSlip;
            }
            set
            {
                if (Equals(customerAccountSignatureSlip, value))
                    return;
                customerAccountSignatureSlip = value;
                OnPropertyChanged(nameof(CustomerAccountSignatureSlip));
            }
        }

        [NotMapped]
        public string CustomerAccountName
        {
            get
            {
                return customerAccountName;
            }
            set
            {
                if (string.Equals(customerAccountName, value, StringComparison.Ordinal))
                    return;
                customerAccountName = value;
                OnPropertyChanged(nameof(CustomerAccountName));
            }
        }

        [NotMapped]
        public List<ForeignCurrency> ForeignCurrencyList
        {
            get
            {
                return foreignCurrencyList;
            }
            set
            {
                if (Equals(foreignCurrencyList, value))
                    return;
                foreignCurrencyList = value;
                OnPropertyChanged(nameof(ForeignCurrencyList));
            }
        }

        /// <summary>
        /// TimeSettled starts at the construction time, not at settlement. It keeps that value
        /// until a caller assigns it, even if Settled never becomes true.
        /// </summary>
        [NotMapped]
        public DateTime TimeSettled
        {
            get
            {
                return timeSettled;
            }
            set
            {
                if (Equals(timeSettled, value))
                    return;
                timeSettled = value;
                OnPropertyChanged(nameof(TimeSettled));
            }
        }

        /// <summary>
        /// DwellTime is not computed from TimeStarted and TimeSettled here. It stays 0 until
        /// assigned.
        /// </summary>
        [NotMapped]
        public int? DwellTime
        {
            get
            {
                return dwellTime;
            }
            set
            {
                if (Equals(dwellTime, value))
                    return;
                dwellTime = value;
                OnPropertyChanged(nameof(DwellTime));
            }
        }

        /// <summary>
        /// OriginalTicketId is NotMapped and starts at 0, so it is not written with the row.
        /// </summary>
        [NotMapped]
        public int? OriginalTicketId
        {
            get
            {
                return originalTicketId;
            }
            set
            {
                if (Equals(originalTicketId, value))
                    return;
                originalTicketId = value;
                OnPropertyChanged(nameof(OriginalTicketId));
            }
        }
        /// <summary>
        /// The null-conditional call reads the delegate once. A handler removed on another thread
        /// between the check and the call can no longer cause a null dereference. Handlers run on
        /// the thread that called the setter, which may not be the UI thread.
        /// </summary>
        protected virtual void OnPropertyChanged(string propertyName)
        {
            // A new PropertyChangedEventArgs is allocated for each change. Passing the property
            // name lets a binding refresh just that one value.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        /// A field-like event, so this ticket holds its subscribers strongly. A subscriber stays
        /// reachable for as long as the ticket does, unless it unsubscribes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
