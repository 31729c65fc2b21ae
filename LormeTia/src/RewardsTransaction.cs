/*
 * Records one rewards transaction against the card named by the CardId string, with its type,
 * amount and where and by whom it was made; the Void fields hold the same details for a voiding.
 */
using System;
using System.ComponentModel.DataAnnotations;
namespace LormeTia
{
    public class RewardsTransaction
    {
        [Key]
        public Guid Id { get; set; }
        public string CardId { get; set; }
        public Enums.RewardsTransactionType TransactionType { get; set; }
        public double Amount { get; set; }
        public string StoreId { get; set; }
        public string MerchantId { get; set; }
        public string Cashier { get; set; }
        public DateTime TimeStamp { get; set; }
        public int StationId { get; set; }
        public bool Void { get; set; }
        public string VoidCashierName { get; set; }
        public string VoidStoreId { get; set; }
        public int VoidStationId { get; set; }
        /// <summary>
        /// Stored as text, unlike TimeStamp.
        /// </summary>
        public string VoidTimeStamp { get; set; }
        public int OrderId { get; set; }
        public DateTime Expires { get; set; }
    }
}
