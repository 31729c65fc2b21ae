/*
 * Holds what one order-type choice shows and means: background and foreground colors, icon, id,
 * name, store, and whether delivery zones appear.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class OrderTypeButton : INotifyPropertyChanged
    {
        public string OrderTypeBackground { get; set; }
        public string OrderTypeForeground { get; set; }
        public string OrderTypeIcon { get; set; }
        public int OrderTypeId { get; set; }
        public string OrderTypeName { get; set; }
        public bool ShowDeliveryZones { get; set; }
        public string StoreId { get; set; }
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
