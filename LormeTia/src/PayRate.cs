/*
 * Maps the PayRates table through its key alone, so queries through this class read and write only
 * PayRateId.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the PayRates table.
    /// </summary>
    [Table("PayRates")]
    public class PayRate : INotifyPropertyChanged
    {
        [Key]
        public int PayRateId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
