/*
 * Describes one manager report entry: its id, description and translated description, the report
 * text, whether it is disabled, and whether it prints automatically at end of day.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace LormeTia
{
    public class ManagerMiniReportInfo : INotifyPropertyChanged
    {
        public bool AutoPrintEndOfDay { get; set; }

        public string Description { get; set; }

        public bool Disable { get; set; }

        public int ReportId { get; set; }

        public string ReportText { get; set; }

        public string TranslateDescription { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
