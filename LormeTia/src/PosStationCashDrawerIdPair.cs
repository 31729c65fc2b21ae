/*
 * Pairs a POS station id with a cash drawer id, the element type of the drawer-reset list in
 * EndOfDayInfo.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace LormeTia
{
    public class PosStationCashDrawerIdPair : INotifyPropertyChanged
    {
        public int PosStationId;

        public int CashDrawerId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
