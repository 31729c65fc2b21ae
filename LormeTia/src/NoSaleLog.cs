/*
 * Maps one row of the NoSaleLog table, keyed by NoSaleLogId, linking a user, a no-sale reason id,
 * a station and a cash drawer to a time. Every column but the key may be null.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the NoSaleLog table.
    /// </summary>
    [Table("NoSaleLog")]
    public class NoSaleLog : INotifyPropertyChanged
    {
        [Key]
        public int NoSaleLogId { get; set; }
        public int? UserId { get; set; }
        public int? NoSaleReasonId { get; set; }
        public int? PosStationId { get; set; }
        public int? CashDrawerId { get; set; }
        public DateTime? TimeDateStamp { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
