/*
 * Holds one debit or credit row against a customer account. SaleAmount and DepositAmount carry the
 * money, Void and VoidReason mark cancelled rows, and RowGuid with IsSynced identify the row and
 * its sync state. NotMapped members hold display text, colors and related ids that are not stored
 * and stay at their defaults unless set elsewhere.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
#nullable enable

namespace LormeTia
{
    /// <summary>
    /// Class CustomerAccountTransaction.
    /// Implements the <see cref="System.ComponentModel.INotifyPropertyChanged" />
    /// </summary>
    /// <seealso cref="System.ComponentModel.INotifyPropertyChanged" />
    public class CustomerAccountTransaction : System.ComponentModel.INotifyPropertyChanged
    {

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="CustomerAccountTransaction"/> class.
        /// </summary>
        public CustomerAccountTransaction()
        {
            // Each instance gets a fresh Guid and starts unsynced; TransactionId, the key, is left
            // at 0 here.
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }
        #endregion

        #region Fields
        [Key]
        public int TransactionId { get; set; }

        public int? CustomerAccountId { get; set; }

        public int? CustomerId { get; set; }

        /// <summary>
        /// Both amounts are nullable, so a row can carry a sale, a deposit, both or neither.
        /// </summary>
        public double? SaleAmount { get; set; }

        public double? DepositAmount { get; set; }

        public int? UserId { get; set; }

        public int? TicketId { get; set; }

        /// <summary>
        /// The datetime2 column keeps the full range and precision of DateTime; the stamp is not
        /// set by the constructor and stays null until assigned.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public DateTime? TimeDateStamp { get; set; }

        public bool? Void { get; set; }

        /// <summary>
        /// The void reason is limited to 50 characters, the same as the account's DisableReason.
        /// </summary>
        [StringLength(50)]
        public string? VoidReason { get; set; }

        public Guid RowGuid { get; set; }

        public bool? IsSynced { get; set; }

        [NotMapped]
        public string? StoreId { get; set; }

        [NotMapped]
        public string? MerchantId { get; set; }

        [NotMapped]
        public string? TimeDateStampText { get; set; }

        [NotMapped()]
        public int OrderId { get; set; }

        [NotMapped()]
        public string? TransactionTypeText { get; set; }

        [NotMapped()]
        public string? BackgroundColor { get; set; }

        [NotMapped()]
        public string? OrderIdText { get; set; }

        [NotMapped()]
        public string? BorderBackgroundColor { get; set; }

        [NotMapped()]
        public int CashierId { get; set; }
        
        [NotMapped()] 
        public string? CashierText { get; set; }

        [NotMapped()]
        public string? DateText { get; set; }

        [NotMapped()] 
        public string? ForegroundColor { get; set; }

        /// <summary>
        /// Not nullable, so it reads 0 instead of null when no gratuity is set.
        /// </summary>
        [NotMapped()]
        public double GratuityAmount { get; set; }

        [NotMapped()]
        public string? ImagePath { get; set; }

        [NotMapped()]
        public string? TransactionDescription { get; set; }

        [NotMapped()]
        public string? TransactionVoidText { get; set; }

        [NotMapped()]
        public string? UserIdText { get; set; }
          
        [NotMapped()]
        public int PosStationId { get; set; }
        #endregion

        public event PropertyChangedEventHandler? PropertyChanged;
    }
}
