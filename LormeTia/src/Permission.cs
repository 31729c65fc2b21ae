/*
 * Maps one row of the Permissions table: a key, a text name, a ThirdPartyId, a DefaultOrderTypeId
 * and a long list of nullable bool flags, each stored in its own column. IsAssigned is the only
 * NotMapped member, so it is the only one never stored.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Permissions table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("Permissions")]
    public class Permission : INotifyPropertyChanged
    {
        [Key]
        public int PermissionId { get; set; }
        /// <summary>
        /// Every flag is a bool?, so each can be null as well as true or false. Code that tests a
        /// flag must decide whether null grants or denies.
        /// </summary>
        public bool? AllowCashSale { get; set; }
        public bool? AllowSettle { get; set; }
        /// <summary>
        /// The class is itself called Permission, and C# forbids a member with the same name as its
        /// enclosing type, so the Column attribute maps the Permission column onto Permission1.
        /// </summary>
        [Column("Permission")]
        public string Permission1 { get; set; }
        public string ThirdPartyId { get; set; }
        public bool? AllowCallCenterMessages { get; set; }
        public bool? AllowCashDrawerOpen { get; set; }
        public bool? AllowComp { get; set; }
        public bool? AllowCreditCardAdjust { get; set; }
        public bool? AllowCreditCardOtherUsers { get; set; }
        public bool? AllowCreditCardSale { get; set; }
        public bool? AllowCrossEdit { get; set; }
        public bool? AllowCustomPaymentMethod { get; set; }
        public bool? AllowDiscounts { get; set; }
        public bool? AllowGiftCards { get; set; }
        public bool? AllowHold { get; set; }
        public bool? AllowHouseAccounts { get; set; }
        public bool? AllowInventoryCount { get; set; }
        public bool? AllowInventoryReceive { get; set; }
        public bool? AllowInventoryShrinkage { get; set; }
        public bool? AllowManualDiscounts { get; set; }
        public bool? AllowMiscItems { get; set; }
        public bool? AllowMobileDeviceSettings { get; set; }
        public bool? AllowNoSale { get; set; }
        public bool? AllowOverride { get; set; }
        public bool? AllowPayouts { get; set; }
        public bool? AllowRefund { get; set; }
        public bool? AllowRemoveItems { get; set; }
        public bool? AllowRoomCharge { get; set; }
        public bool? AllowTableManagement { get; set; }
        public bool? AllowTicketTransfer { get; set; }
        public bool? AllowTimeClock { get; set; }
        public bool? AllowTransactionVoid { get; set; }
        public bool? AllowUberEats { get; set; }
        public bool? AllowViewManagerScreenTotals { get; set; }
        public bool? AllowVoidSlip { get; set; }
        public bool? AllowWeightChange { get; set; }
        public bool? DisplaySettledOrders { get; set; }
        public bool? ManagerResetDrawer { get; set; }
        public bool? OrderEntryScreenCashButton { get; set; }
        public bool? OrderEntryScreenGratuityButton { get; set; }
        public bool? TimeClockOnly { get; set; }
        /// <summary>
        /// The one integer column among the flags; it may be null, in which case no default order
        /// type id is set.
        /// </summary>
        public int? DefaultOrderTypeId { get; set; }
        public bool? AllowBackOffice { get; set; }
        public bool? AllowManager { get; set; }
        public bool? AllowMessages { get; set; }
        /// <summary>
        /// A nullable bool kept in memory only. It stays null on every new or loaded object until
        /// the reading code sets it.
        /// </summary>
        [NotMapped]
        public bool? IsAssigned { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
