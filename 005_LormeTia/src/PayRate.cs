using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [Table("PayRates")]
    public class PayRate : INotifyPropertyChanged
    {
        [Key]
        public int PayRateId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
