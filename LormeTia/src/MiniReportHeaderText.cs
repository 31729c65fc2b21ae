/*
 * Holds a business's name, two address lines, city, region, postal code and telephone as seven
 * plain settable string auto-properties, with no logic of its own.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace LormeTia
{
    public class MiniReportHeaderText : INotifyPropertyChanged
    {
        public string BusinessName { get; set; }
        public string BusinessAddress { get; set; }
        public string BusinessAddressLine2 { get; set; }
        public string BusinessCity { get; set; }
        public string BusinessRegion { get; set; }
        public string BusinessPostalCode { get; set; }
        public string BusinessTelephone { get; set; }
        public event PropertyChangedEventHandler? PropertyChanged;
    }
}
