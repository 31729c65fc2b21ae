/*
 * Holds the figures and display text for one cash drawer reset: start amount, counted coin,
 * currency, checks and gift certificates, transaction and order totals, and the ids of drawer,
 * user, station and reset. The PropertyChanged weaver makes each property setter raise
 * PropertyChanged so bound views refresh. The constructor gives both item collections and the
 * three header strings starting values, so a binding never reads them as null before data arrives.
 */
using PropertyChanged;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class CashDrawerResetInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public CashDrawerResetInfo()
        {
            this.DrawerCountChecks = new ObservableCollection<DrawerCountChecks>();
            this.DrawerCountGiftCertificates = new ObservableCollection<DrawerCountGiftCertificates>();

            this.DrawerCountHeaderText = string.Empty;
            this.DrawerCountHeaderBackground = "White";
            this.DrawerCountHeaderForeground = "Gray";
        }
        public int CashDrawerId { get; set; }
        public string CashDrawerReport { get; set; }
        public double CashDrawerTransactionsTotal { get; set; }
        public double CashInDrawer { get; set; }
        public double DrawerCount { get; set; }
        /// <summary>
        /// Replacing the whole collection through this setter raises PropertyChanged, while adding
        /// or removing items raises only the collection's own CollectionChanged.
        /// </summary>
        public ObservableCollection<DrawerCountChecks> DrawerCountChecks { get; set; }
        /// <summary>
        /// This total and DrawerCountGiftCertificatesTotal are separate values that nothing in this
        /// class recomputes from the items.
        /// </summary>
        public double DrawerCountChecksTotal { get; set; }
        public double DrawerCountCoin { get; set; }

        public double DrawerCountCurrency { get; set; }

        public ObservableCollection<DrawerCountGiftCertificates> DrawerCountGiftCertificates { get; set; }
        public double DrawerCountGiftCertificatesTotal { get; set; }

        /// <summary>
        /// Used for visual display of drawer count card
        /// </summary>
        public string DrawerCountHeaderBackground { get; set; }
        /// <summary>
        /// Used for visual display of drawer count card
        /// </summary>
        public string DrawerCountHeaderForeground { get; set; }
        /// <summary>
        /// Used for visual display of drawer count card
        /// </summary>
        public string DrawerCountHeaderText { get; set; }
        public string DrawerStartAmountHeaderText { get; set; }
        public string LastReset { get; set; }
        public double OpenOrdersTotal { get; set; } = 0.0;
        public double SettleOrdersTotal { get; set; }
        public double StartAmount { get; set; }
        public string SubHeader { get; set; }
        public int UserId { get; set; }
        public int PosStationId { get; set; }
        public int DrawerResetId { get; set; }
    }
}
