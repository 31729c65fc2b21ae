/*
 * Maps one card transaction row to the CreditCardTransactions table. Stored columns are nullable,
 * so a missing value reads as null. Many NotMapped members ending in Text sit beside them to hold
 * text forms such as amount, type and server name, and these are never written back. The stored
 * request and response strings travel with the row.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the CreditCardTransactions table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("CreditCardTransactions")]
    public class CreditCardTransaction : INotifyPropertyChanged
    {
        /// <summary>
        /// TransactionId is the key; a new unsaved instance holds 0.
        /// </summary>
        [Key]
        public int TransactionId { get; set; }
        public double? CashBack { get; set; }
        [NotMapped]
        public string AccountNumberText { get; set; }
        public bool? Archived { get; set; }
        public int? BarTabId { get; set; }
        [NotMapped]
        public double BarTabOrderTotal { get; set; }
        [NotMapped]
        public string BarTabOrderTotalDescription { get; set; }
        [NotMapped]
        public bool ButtonVisible { get; set; }
        /// <summary>
        /// CTroutD and TroutD are stored as int?, and each has a NotMapped text member beside it.
        /// </summary>
        public int? CTroutD { get; set; }
        [NotMapped]
        public string CTroutDText { get; set; }
        public bool? Captured { get; set; }
        [NotMapped]
        public string CapturedBackgroundColor { get; set; }
        [NotMapped]
        public string CapturedText { get; set; }
        /// <summary>
        /// Card4 is a string, so leading zeros in the digits are kept as stored.
        /// </summary>
        public string Card4 { get; set; }
        public string CardIssuer { get; set; }
        [NotMapped]
        public string CardIssuerAndNumberText { get; set; }
        public string CardMember { get; set; }
        public bool? CommercialCard { get; set; }
        public string CommercialCardType { get; set; }
        public string CustomerCode { get; set; }
        public string EncStr1 { get; set; }
        public string EncStr2 { get; set; }
        public int? FollowOn { get; set; }
        public double? Gratuity { get; set; }
        [NotMapped]
        public string GratuityText { get; set; }
        /// <summary>A transaction not read from the store is neither hidden nor void.</summary>
        public bool? IsHideDelete { get; set; } = false;
        public string MPAcqRefData { get; set; }
        public string MPRecordNo { get; set; }
        public int? OrderId { get; set; }
        [NotMapped]
        public string OrderIdText { get; set; }
        public int? PosStationId { get; set; }
        [NotMapped]
        public string PosStationIdText { get; set; }
        public int? ServerId { get; set; }
        public bool? Swiped { get; set; }
        [NotMapped]
        public string SwipedText { get; set; }
        public int? TicketEntryId { get; set; }
        public int? TicketId { get; set; }
        /// <summary>
        /// TimeDateStamp is nullable, so a row may carry no time.
        /// </summary>
        public DateTime? TimeDateStamp { get; set; }
        [NotMapped]
        public string TransactionIdText { get; set; }
        [NotMapped]
        public string TransactionTypeAndAmountText { get; set; }
        public int? TransactionTypeId { get; set; }
        [NotMapped]
        public string TransactionTypeText { get; set; }
        public int? TroutD { get; set; }
        [NotMapped]
        public string TroutDText { get; set; }
        /// <summary>
        /// TxAmount, like Gratuity and CashBack, is a nullable double, so an absent amount is null
        /// rather than 0.
        /// </summary>
        public double? TxAmount { get; set; }
        public string TxAuthNo { get; set; }
        public int? TxLogId { get; set; }
        public string TxReference { get; set; }
        public string TxResult { get; set; }
        public string TxSeqNo { get; set; }
        public int? UserId { get; set; }
        [NotMapped]
        public string UserName { get; set; }
        /// <summary>
        /// The initializer gives a new instance false rather than null. When a row is loaded, its
        /// stored value, null included, is assigned over it afterwards.
        /// </summary>
        public bool? Void { get; set; } = false;
        public string XMLRequest { get; set; }
        public string XMLResponse { get; set; }
        [NotMapped]
        public string ServerNameText { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
