/*
 * One open order on the liability report, with its id and balance due; NotifyPropertyChanged takes
 * ready-made event arguments and raises PropertyChanged through a local copy of the handler.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;
using PropertyChanged;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class LiabilityReportOpenOrderInfo : INotifyPropertyChanged
    {
        public double BalanceDue { get; set; }

        public int OrderId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void NotifyPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChangedEventHandler propertyChanged = PropertyChanged;
            if (propertyChanged != null)
                propertyChanged(this, eventArgs);
        }
    }
}
