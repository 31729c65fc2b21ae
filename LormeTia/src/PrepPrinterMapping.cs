/*
 * Maps a prep printer id to a destination printer id, with display text and an integer printer
 * type.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class PrepPrinterMapping : INotifyPropertyChanged
    {
        public int DestinationPrinterId { get; set; }
        public int PrepPrinterId { get; set; }
        public string PrepPrinterText { get; set; }
        public int PrepPrinterType { get; set; }
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
