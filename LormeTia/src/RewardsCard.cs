/*
 * Describes a rewards card as a stored record keyed by a Guid, with issue, expiry and deactivation
 * details. The [NotMapped] fields carry display text, balance totals and service-call results
 * without being stored. The constructor creates the Transactions list and registers it with
 * Xamarin.Forms collection synchronization. Bindings that reach the list from other threads then
 * go through ObservableCollectionCallback, which locks the list before running the access.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Xamarin.Forms;

namespace LormeTia
{
    public class RewardsCard
    {
        public RewardsCard()
        {
            // Failures are written to the error log and swallowed. If registration fails,
            // Transactions still holds the new empty list, because it is assigned first.
            try
            {
                Transactions = new List<RewardsTransaction>();

                // Only this list instance is registered; a list assigned later through the setter
                // is not registered by this code.
                BindingBase.EnableCollectionSynchronization(Transactions, null, ObservableCollectionCallback);
            }
            catch (Exception ex)
            {
                SettingsHelpers.ErrorLog.WriteErrorLog(ex);
            }
        }

        /// <summary>
        /// Reads and writes take the same lock, because writeAccess and context are ignored. Code
        /// that changes Transactions off the UI thread must lock this same list object to stay
        /// serialized with binding access.
        /// </summary>
        private void ObservableCollectionCallback(IEnumerable collection, object context, Action accessMethod, bool writeAccess)
        {
            try
            {
                lock (collection)
                {
                    // A null accessMethod is skipped, and exceptions it throws are logged instead
                    // of reaching the binding engine.
                    accessMethod?.Invoke();
                }
            }
            catch (Exception ex)
            {
                SettingsHelpers.ErrorLog.WriteErrorLog(ex);
            }
        }

        [Key]
        public Guid Id { get; set; }
        public string TrackData { get; set; }
        public string Phone { get; set; }
        public string Email { get; set; }
        public string IpAddress { get; set; }
        /// <summary>
        /// Dates format as year-month-day, including in edit mode.
        /// </summary>
        [DisplayFormat(DataFormatString = "{0:yyyy-MM-dd}", ApplyFormatInEditMode = true)]
        public DateTime DateIssued { get; set; }
        public string IssuedByCashier { get; set; }
        public string IssuedStoreId { get; set; }
        public int IssuedStationId { get; set; }
        public string MerchantId { get; set; }
        [DisplayFormat(DataFormatString = "{0:yyyy-MM-dd}", ApplyFormatInEditMode = true)]
        public DateTime Expires { get; set; }
        public string CustomerId { get; set; }
        public bool Deactivated { get; set; }
        public string DeactivatedCashierName { get; set; }
        public string DeactivatedStoreId { get; set; }
        [DisplayFormat(DataFormatString = "{0:yyyy-MM-dd}", ApplyFormatInEditMode = true)]
        public DateTime DeactivatedTimeStamp { get; set; }

        /// <summary>
        /// Fields from here on are excluded from the stored mapping and start at their defaults,
        /// except Transactions, which the constructor sets.
        /// </summary>
        [NotMapped]
        public Enums.RewardsCardStatus Status { get; set; }
        [NotMapped]
        public string DateIssuedText { get; set; }
        [NotMapped]
        public string SoldByUserName { get; set; }
        [NotMapped]
        public string CustomerName { get; set; }
        [NotMapped]
        public double Accrued { get; set; }
        [NotMapped]
        public double Redeemed { get; set; }
        [NotMapped]
        public double Remaining { get; set; }
        [NotMapped]
        public string StoreName { get; set; }
        [NotMapped]
        public double? GiftCardAddValueTotal { get; set; }
        [NotMapped]
        public double? GiftCardSalesTotal { get; set; }
        /// <summary>
        /// Balances format as currency in the current culture.
        /// </summary>
        [NotMapped]
        [DisplayFormat(DataFormatString = "{0:c}", ApplyFormatInEditMode = true)]
        public double? GiftCardAvailableBalance { get; set; }
        [NotMapped]
        public double? LoyaltyCardBonusTotal { get; set; }
        [NotMapped]
        public double? LoyaltyCardRedeemedTotal { get; set; }
        [NotMapped]
        [DisplayFormat(DataFormatString = "{0:c}", ApplyFormatInEditMode = true)]
        public double? LoyaltyCardAvailableBalance { get; set; }
        [NotMapped]
        public double? InitialAmount { get; set; }
        [NotMapped]
        public bool? IsLoyalty { get; set; }
        [NotMapped]
        public bool? IsSuccessful { get; set; }
        [NotMapped]
        public int? TransactionId { get; set; }
        [NotMapped]
        public string ErrorMessage { get; set; }
        [NotMapped]
        public string ServiceURL { get; set; }
        [NotMapped]
        public bool AlreadyActivated { get; set; }
        [NotMapped]
        public bool Expired { get; set; }
        [NotMapped]
        public bool InsufficientFunds { get; set; }
        [NotMapped]
        public List<RewardsTransaction> Transactions { get; set; }
    }
}
