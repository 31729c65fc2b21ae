/*
 * Record of a label print request with printer id, count, timestamp, and printed and synced flags.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class LabelPrintJob
    {
        [Key]
        public int Id { get; set; }
        public string Label { get; set; } = string.Empty;
        public int LabelPrinterId { get; set; }
        public int Count { get; set; }
        public DateTime TimeStamp { get; set; }
        public bool IsPrinted { get; set; }
        public string StoreId { get; set; } = string.Empty;
        public string MerchantId { get; set; } = string.Empty;
        public bool IsSynced { get; set; }
        /// <summary>
        /// Initializers take the place of a constructor: strings start empty, and each new object
        /// gets a fresh GUID.
        /// </summary>
        public Guid RowGuid { get; set; } = Guid.NewGuid();
    }
}
