/*
 * Maps one row of the LoyaltyCardTransactions table, keyed by LoyaltyCardTransactionId, recording
 * an Amount against a card and a ticket with the user, terminal and time. Void, VoidByUserId and
 * Archived are nullable, so a row can hold null in them rather than false.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the LoyaltyCardTransactions table.
    /// </summary>
    [Table("LoyaltyCardTransactions")]
    public class LoyaltyCardTransaction : INotifyPropertyChanged
    {
        [Key]
        public int LoyaltyCardTransactionId { get; set; }
        public int? LoyaltyCardId { get; set; }
        public int? TicketId { get; set; }
        public double? Amount { get; set; }
        public int? UserId { get; set; }
        public int? TerminalId { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        public bool? Void { get; set; }
        public int? VoidByUserId { get; set; }
        public bool? Archived { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
