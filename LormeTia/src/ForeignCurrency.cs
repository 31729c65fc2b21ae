using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the ForeignCurrency table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("ForeignCurrency")]
    public class ForeignCurrency : INotifyPropertyChanged
    {
        [Key]
        public int ForeignCurrencyId { get; set; }
        public double? ExchangeRate { get; set; }
        public string Abbreviation { get; set; }
        [NotMapped]
        public string BalanceDueButtonText { get; set; }
        public string CurrencyName { get; set; }
        public string Symbol { get; set; }
        public string Country { get; set; }
        [NotMapped]
        public string CurrencyDescriptionButtonText { get; set; }
        [NotMapped]
        public string ExchangeRateButtonText { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
