using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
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
