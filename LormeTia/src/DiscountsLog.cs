using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the DiscountsLog table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("DiscountsLog")]
    public class DiscountsLog : INotifyPropertyChanged
    {
        [Key]
        public int DiscountLogId { get; set; }
        public int? DiscountId { get; set; }
        [NotMapped]
        public string PrintText { get; set; }
        public int? TaxRateId { get; set; }
        public int? TicketId { get; set; }
        public double? TotalAmount { get; set; }
        public int? TotalItems { get; set; }
        public int? UserId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
