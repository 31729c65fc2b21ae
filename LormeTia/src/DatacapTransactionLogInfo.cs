/*
 * A log row for one payment exchange, keyed by Id, holding request and response text, approval,
 * station, user and a sync flag.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class DatacapTransactionLogInfo
    {
        [Key]
        public int Id { get; set; }
        public int TicketId { get; set; }
        public string TransactionType { get; set; } = string.Empty;
        public bool Approved { get; set; } = false;
        public string XmlRequest { get; set; } = string.Empty;
        public string XmlResponse { get; set; } = string.Empty;
        public int PosStationId { get; set; } = 1;
        public int UserId { get; set; } = 0;
        /// <summary>
        /// Local time taken when the object is built, not when it is saved.
        /// </summary>
        public DateTime TimeStamp { get; set; } = DateTime.Now;
        /// <summary>
        /// A fresh Guid is generated for every new instance.
        /// </summary>
        public Guid RowGuid { get; set; } = Guid.NewGuid();
        public string StoreId { get; set; } = string.Empty;
        public bool IsSynced { get; set; } = false;
    }
}
