/*
 * Models a customer account as a stored record with display metadata, along with a collection of
 * its transactions that Xamarin.Forms bindings may read from other threads. The constructor gives
 * each instance a fresh RowGuid, an empty TransactionsInfo and IsSynced false. It then registers
 * that collection for cross-thread binding, with a callback that runs each access under a lock on
 * the collection. Properties marked NotMapped are left out of database mapping and hold computed
 * or screen text, while the rest carry column types, length limits and a key for storage.
 * Construction failures are logged instead of thrown.
 */
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Xamarin.Forms;
#nullable enable

namespace LormeTia
{
    /// <summary>
    /// Tracks and account enumerating debits/credits against it.
    /// </summary>
    public class CustomerAccount
    {
        /// <summary>
        /// Create a new instance of this object.
        /// </summary>
        public CustomerAccount()
        {

            // Any exception here is logged and swallowed, so the object can come back with only
            // some of these members set, for example TransactionsInfo created but never registered
            // for synchronization.
            try
            {
                RowGuid = Guid.NewGuid();
                TransactionsInfo = new ObservableCollection<CustomerAccountTransaction>();
                IsSynced = false;

                // Registration covers only this collection instance; a collection later assigned
                // to TransactionsInfo is not registered. Code that changes the collection off the
                // UI thread has to lock this same instance to stay in step with binding reads.
                BindingBase.EnableCollectionSynchronization(TransactionsInfo, null, ObservableCollectionCallback);
            }
            catch (Exception ex)
            {
                SettingsHelpers.ErrorLog.WriteErrorLog(ex);
            }

        }

        /// <summary>
        /// Has to be here in order to work with the ObservableCollection.
        /// </summary>
        /// <param name="collection">The collection.</param>
        /// <param name="context">The context.</param>
        /// <param name="accessMethod">The access method.</param>
        /// <param name="writeAccess">if set to <c>true</c> [write access].</param>
        private void ObservableCollectionCallback(IEnumerable collection, object? context, Action? accessMethod, bool writeAccess)
        {
            // Xamarin.Forms calls this whenever a binding reads or writes the registered
            // collection. Context is unused and writeAccess is ignored, so reads and writes take
            // the same exclusive lock.
            try
            {
                // `lock` ensures that only one thread access the collection at a time
                lock (collection)
                {
                    // A null access method does nothing.
                    accessMethod?.Invoke();
                }
            }
            catch (Exception ex)
            {
                SettingsHelpers.ErrorLog.WriteErrorLog(ex);
            }
        }

        /// <summary>
        /// Defaults to the moment the instance is constructed, not to when it is first saved.
        /// </summary>
        [Column(TypeName = "datetime2")]
        [ReadOnly(true), Display(Name = "Date Created", Description = "Date this account was started (read-only)")]
        public DateTime? DateCreated { get; set; } = DateTime.Now;

        /// <summary>
        /// Starts at 0.0; because the type is nullable, null stays distinct from a zero limit.
        /// </summary>
        [Display(Name = "Account Limit", Description = "Enter the maximum balance due allowed")]
        public double? MaximumValue { get; set; } = 0.0;

        /// <summary>
        /// Also defaults to construction time, so a new account's expiry matches its creation
        /// moment until DateExpires is set.
        /// </summary>
        [Column(TypeName = "datetime2")]
        [Display(Name = "Expires", Description = "Date account expires")]
        public DateTime? DateExpires { get; set; } = DateTime.Now;

        [NotMapped()]
        [ReadOnly(true), Display(Name = "Customer Name", Description = "Customer Name (read only)")]
        public string? CustomerName { get; set; }

        [NotMapped(), ReadOnly(true), Display(Name = "Payment Status", Description = "Current account balance (read-only)")]
        public string? PaymentStatus { get; set; }

        [NotMapped(), ReadOnly(true), Display(Name = "Created By", Description = "Employee that created this account (read-only)")]
        public string? CreatedBy { get; set; }

        /// <summary>
        /// Stored text for the deactivation reason is capped at 50 characters.
        /// </summary>
        [StringLength(50)]
        [Display(Name = "Reason Deactivated", Description = "Enter the reason that this account was deactivated")]
        public string? DisableReason { get; set; }

        [Display(Name = "Deactivated", Description = "Check the box to deactivate this account")]
        public bool? Disable { get; set; } = false;

        [StringLength(100)]
        [Display(Name = "Barcode", Description = "Enter or scan the barcode without the start or end sentinel")]
        public string? CardBarcode { get; set; }

        [StringLength(50)]
        [Display(Name = "Card Number", Description = "Enter the magnetic card track without the start or end sentinel")]
        public string? CardNumber { get; set; }

        /// <summary>
        /// Key marks this int as the primary key; RowGuid is a separate identifier generated per
        /// instance.
        /// </summary>
        [Key]
        [ReadOnly(true)]
        [Category("Reporting"), Display(Name = "Customer Account Id")]
        [Description("Read-only unique identifier used for custom sql queries and reports")]
        public int CustomerAccountId { get; set; }

        public int? CustomerId { get; set; } = 0;

        public int? UserId { get; set; }

        public int? CardSwipe { get; set; }

        /// <summary>
        /// This property and the other NotMapped text and computed values are not stored and stay
        /// null unless other code fills them.
        /// </summary>
        [NotMapped()]
        public string? CustomerAccountIdSettleScreenText { get; set; }

        [NotMapped()]
        public string? CustomerNameText { get; set; }

        [NotMapped()]
        public string? DateCreatedText { get; set; }

        [NotMapped()]
        public string? DateExpiresText { get; set; }

        [NotMapped()]
        public string? BalanceDueText { get; set; }

        [NotMapped()]
        public string? LastUsed { get; set; }

        [NotMapped()]
        public double? BalanceDue { get; set; }

        [NotMapped()]
        public double? RemainingAmount { get; set; }

        [NotMapped()]
        public string? RemainingAmountSettleScreenText { get; set; }

        [NotMapped()]
        public ObservableCollection<CustomerAccountTransaction>? TransactionsInfo { get; set; }

        /// <summary>
        /// Each constructor call assigns a new Guid, so each new instance has its own value until
        /// it is overwritten.
        /// </summary>
        public Guid RowGuid { get; set; }

        public bool? RequireSwipe { get; set; } = false;

        /// <summary>
        /// Set to false on construction, so a newly created account starts out unsynced.
        /// </summary>
        public bool? IsSynced { get; set; }

        [NotMapped()]
        public string? StoreId { get; set; }

        [NotMapped()]
        public string? MerchantId { get; set; }

        [NotMapped()]
        public int DefaultCustomerDetailsId { get; set; }
    }
}
