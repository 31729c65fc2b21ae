using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// One guest's share of an order: the items that guest ordered and how far they have gone.
    /// </summary>
    public class GuestCheck : INotifyPropertyChanged
    {
        public bool AddedSeat { get; set; }
        public bool BevDiscountApplied { get; set; }
        public int GuestCheckId { get; set; }
        public string GuestCheckName { get; set; }
        public int GuestID { get; set; }
        public string GuestName { get; set; }
        public ObservableCollection<TicketDetail> OrderItems { get; set; } = new ObservableCollection<TicketDetail>();
        public SendState SendState { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
