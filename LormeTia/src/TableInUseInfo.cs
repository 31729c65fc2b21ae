/*
 * Records an occupied table by its seating chart detail ID, with the user, the guest count, the
 * order total and a timestamp.
 */
using System;
using System.ComponentModel;
using PropertyChanged;

namespace LormeTia
{

    public class TableInUseInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public Double OrderTotal { get; set; }
        public Int32 SeatingChartDetailsId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public Int32 UserId { get; set; }
        public Int32 Guests { get; set; }
    }
}
