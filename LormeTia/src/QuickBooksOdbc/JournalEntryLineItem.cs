/*
 * Holds one journal entry line as settable properties: line type, account, amount, memo, entity,
 * class, sales-tax item and billable status.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class JournalEntryLineItem
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        /// <summary>
        /// JournalEntryId is a plain string. Nothing here checks it against a JournalEntry.Id.
        /// </summary>
        public string JournalEntryId { get; set; }
        public string JournalLineType { get; set; }
        public string AccountId { get; set; }
        public string AccountName { get; set; }
        /// <summary>
        /// Amount has no sign or range check. JournalLineType is free text with no allowed values
        /// enforced.
        /// </summary>
        public decimal Amount { get; set; }
        public string Memo { get; set; }
        public string EntityId { get; set; }
        public string EntityName { get; set; }
        public string ClassId { get; set; }
        public string ClassName { get; set; }
        public string ItemSalesTaxId { get; set; }
        public string ItemSalesTaxName { get; set; }
        public string BillableStatus { get; set; }
    }
}
