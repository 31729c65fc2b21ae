/*
 * Holds one journal entry header with its transaction number, date, adjustment flags and currency
 * data. Its lines are kept only as a single LineItems string.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class JournalEntry
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public int TxnNumber { get; set; }
        public DateTime TxnDate { get; set; }
        public string RefNumber { get; set; }
        public bool IsAdjustment { get; set; }
        public bool IsHomeCurrencyAdjustment { get; set; }
        public bool IsAmountsEnteredInHomeCurrency { get; set; }
        public string CurrencyId { get; set; }
        public string CurrencyName { get; set; }
        public decimal ExchangeRate { get; set; }
        public string ExternalGUID { get; set; }
        /// <summary>
        /// This class does not parse LineItems or check that its lines balance.
        /// </summary>
        public string LineItems { get; set; }
    }
}
