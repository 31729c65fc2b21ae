/*
 * Holds one loyalty card for display: customer, issue date, accrued, redeemed and remaining
 * figures in numeric and text form, and a history of redemptions. The constructor starts with an
 * empty history, id 0 and empty track data. It then registers the history for Xamarin.Forms
 * collection synchronization, and the framework calls ObservableCollectionCallback around each
 * later access. Setup failures go to ErrorLog rather than being thrown, which can leave the card
 * partly initialized.
 */
using PropertyChanged;
using SettingsHelpers;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using Xamarin.Forms;
using Microsoft.VisualBasic;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class LoyaltyCard : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public LoyaltyCard()
        {
            try
            {
                this.LoyaltyCardRedeemedHistory = new ObservableCollection<LoyaltyCardRedeemedInfo>();

                this.LoyaltyCardId = 0;
                this.TrackData = string.Empty;

                //This is required to share memory between task threads, otherwise init of a new item when tasks are running works, but not items added once the tasks ar already running.
                BindingBase.EnableCollectionSynchronization(this.LoyaltyCardRedeemedHistory, null, this.ObservableCollectionCallback);
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }
        /// <summary>
        /// Locking on the collection itself makes reads and writes wait for the same lock, whatever
        /// the writeAccess flag says.
        /// </summary>
        void ObservableCollectionCallback(IEnumerable collection, object context, Action accessMethod, bool writeAccess)
        {
            try
            {
                // `lock` ensures that only one thread access the collection at a time
                lock (collection)
                {
                    accessMethod?.Invoke();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }
        public string Accrued { get; set; }
        public string CustomerName { get; set; }
        /// <summary>
        /// Each new card is stamped with the current local date and time when it is constructed.
        /// </summary>
        public DateTime? DateIssued { get; set; } = DateAndTime.Now;
        public string DateIssuedText { get; set; }
        public int? LoyaltyCardId { get; set; }
        public ObservableCollection<LoyaltyCardRedeemedInfo> LoyaltyCardRedeemedHistory { get; set; }
        public double? MoneyAccrued { get; set; }
        public double? MoneyRedeemed { get; set; }
        public double? OrdersTotal { get; set; }
        public string OrdersTotalText { get; set; }
        public int? PointsAccrued { get; set; }
        public int? PointsRedeemed { get; set; }
        public string Redeemed { get; set; }
        public string Remaining { get; set; }
        public string SoldByUserName { get; set; }
        public string TrackData { get; set; }
    }
}
