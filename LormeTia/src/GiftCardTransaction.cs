/*
 * Holds one gift card transaction: a sale or an added value against a card stripe, with its user,
 * ticket, void reason and sync markers. It is keyed by TransactionId. NotMapped properties carry
 * store identity, display text, colors and button state that never reach the table. Change
 * notification is written by hand, and only the Void setter raises it; the other properties are
 * plain auto-properties that notify nobody when set.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class GiftCardTransaction : INotifyPropertyChanged
    {
        /// <summary>
        /// Each instance starts with a new RowGuid and IsSynced false.
        /// </summary>
        public GiftCardTransaction()
        {
            RowGuid = System.Guid.NewGuid();
            IsSynced = false;
        }
        [Key]
        public int TransactionId { get; set; }
        [StringLength(200)]
        public string GiftCardStripe { get; set; }
        public int? UserId { get; set; }
        /// <summary>
        /// datetime2 keeps full DateTime precision, unlike the smalldatetime column used by the
        /// server log.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public DateTime? TimeDateStamp { get; set; }
        public double? SaleAmount { get; set; }
        public double? AddValueAmount { get; set; }
        [StringLength(200)]
        public string VoidReason { get; set; }
        public int? TicketId { get; set; }
        public System.Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }
        [NotMapped]
        public string GiftCardStripeText { get; set; }
        [NotMapped]
        public string TimeDateStampText { get; set; }
        [NotMapped]
        public int? OrderId { get; set; }
        [NotMapped]
        public string OrderIdText { get; set; }
        [NotMapped]
        public string TransactionTypeBackground { get; set; }
        [NotMapped]
        public string UserNameText { get; set; }
        [NotMapped]
        public string TransactionIdText { get; set; }
        [NotMapped]
        public string SummaryForeground { get; set; }
        [NotMapped]
        public string SummaryForegroundColor { get; set; }
        [NotMapped]
        public string TransactionTypeText { get; set; }

        /// <summary>
        /// Being a plain bool, this backing field makes the Void getter return false, never null,
        /// until it is set to true.
        /// </summary>
        private bool _void = false;
        public bool? Void
        {
            get
            {
                return _void;
            }
            set
            {
                // Exits before storing or notifying when nothing would change; for example, with
                // Void already false, assigning null or false returns here, so subscribers hear
                // only real changes.
                if (Void == (value ?? false)) return;
                // A null value is stored as false, matching the plain bool backing field.
                _void = value ?? false;
                OnPropertyChanged("Void");
            }
        }
        [NotMapped]
        public bool VoidTransactionButtonEnabled { get; set; }
        [NotMapped]
        public string BackgroundColor { get; set; }
        [NotMapped]
        public bool VoidTransactionConfirmationVisible { get; set; }
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            // Copying the delegate to a local means a subscriber that unsubscribes between the
            // null check and the call cannot cause a null reference.
            var handler = PropertyChanged;
            if (handler != null)
                handler(this, new PropertyChangedEventArgs(PropertyName));
        }
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
