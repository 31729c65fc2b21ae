/*
 * One prep printer entry with its id, name, enabled state and a selection flag.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class PrepPrinter : INotifyPropertyChanged
    {
        public bool Enabled { get; set; }
        public int PrepPrinterId { get; set; }
        public string PrepPrinterName { get; set; }
        public bool IsSelected { get; set; }
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
