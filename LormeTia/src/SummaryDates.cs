/*
 * Holds a start and end date for a summary, along with local and US text forms of each.
 */
using System;
using PropertyChanged;
using System.ComponentModel;

namespace LormeTia
{
    public class SummaryDates : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        /// <summary>
        /// These strings are set independently of StartDate and EndDate, and nothing here updates
        /// them when the dates change.
        /// </summary>
        public String strStartDateLocal { get; set; }
        public String strEndDateLocal { get; set; }
        public String strStartDateUS { get; set; }
        public String strEndDateUS { get; set; }
    }
}
