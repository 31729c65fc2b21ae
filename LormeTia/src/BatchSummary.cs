/*
 * Holds twelve caption-and-value text slots, where each HeaderN goes with the ValueN of the same
 * number. All members are nullable auto-properties, so an unused slot simply stays null.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class BatchSummary : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler? PropertyChanged;

        /// <summary>
        /// Slots are addressed by the number in the property name, not by an index, so a thirteenth
        /// slot would mean declaring both a new header and a new value property.
        /// </summary>
        public string? Header1 { get; set; }
        public string? Value1 { get; set; }
        public string? Header2 { get; set; }
        public string? Value2 { get; set; }
        public string? Header3 { get; set; }
        public string? Value3 { get; set; }
        public string? Header4 { get; set; }
        public string? Value4 { get; set; }
        public string? Header5 { get; set; }
        public string? Value5 { get; set; }
        public string? Header6 { get; set; }
        public string? Value6 { get; set; }
        public string? Header7 { get; set; }
        public string? Value7 { get; set; }
        public string? Header8 { get; set; }
        public string? Value8 { get; set; }
        public string? Header9 { get; set; }
        public string? Value9 { get; set; }
        public string? Header10 { get; set; }
        public string? Value10 { get; set; }
        public string? Header11 { get; set; }
        public string? Value11 { get; set; }
        public string? Header12 { get; set; }
        public string? Value12 { get; set; }
    }
}
