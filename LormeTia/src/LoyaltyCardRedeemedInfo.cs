/*
 * Records one loyalty card redemption: amount, date and order id, each paired with a text form for
 * display. Setters raise PropertyChanged through the weaver.
 */
using PropertyChanged;
using System;
using System.ComponentModel;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class LoyaltyCardRedeemedInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public double AmountRedeemed { get; set; }
        public string AmountRedeemedText { get; set; }
        public DateTime DateTime { get; set; }
        public string DateTimeText { get; set; }
        public int OrderId { get; set; }
        public string OrderIdText { get; set; }
    }
}
