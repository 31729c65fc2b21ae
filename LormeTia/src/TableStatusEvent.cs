/*
 * Entity logging one table status change: the seating chart and ticket, the TableStatusId, the
 * user and time, an Archived flag, and store, merchant and sync fields.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public partial class TableStatusEvent
    {
        [Key]
        public int Id { get; set; }
        public int SeatingChartId { get; set; }
        public int TicketId { get; set; }
        public int TableStatusId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public int UserId { get; set; }
        public bool Archived { get; set; }
        public string StoreId { get; set; }
        public bool IsSynced { get; set; }
        public string MerchantId { get; set; }
        /// <summary>
        /// RowGuid is not generated on construction and must be assigned.
        /// </summary>
        public Guid RowGuid { get; set; }
    }
}
