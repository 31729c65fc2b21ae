/*
 * Holds one rewards rule: an amount tied to a rule date, store and merchant, with a RowGuid and an
 * IsSynced flag kept alongside the integer key.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
// ReSharper disable CheckNamespace
namespace LormeTia
{
    public class RewardsRule : INotifyPropertyChanged
    {
        [Key]
        public int Id { get; set; }
        public DateTime RuleDate { get; set; }
        public double Amount { get; set; }
        public string StoreId { get; set; }
        public Guid RowGuid { get; set; }
        public bool IsSynced { get; set; }
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
