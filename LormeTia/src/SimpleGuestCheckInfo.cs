/*
 * Data holder for one display line: a guest flag, plus strings for guest id, name, icon data, item
 * GUID, display text and foreground color.
 */
namespace LormeTia
{
    public class SimpleGuestCheckInfo : System.ComponentModel.INotifyPropertyChanged
    {
        public bool IsGuest { get; set; }
        public string GuestID { get; set; }
        public string GuestName { get; set; }
        public string ItemStatusIconData { get; set; }
        public string OrderItemGuid { get; set; }
        public string OrderItemDisplay { get; set; }
        public string ForegroundColor { get; set; }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
    }
}
