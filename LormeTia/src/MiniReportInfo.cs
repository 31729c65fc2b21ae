/*
 * Carries a report's id, name, translated name, text, SQL string and record count as plain
 * settable auto-properties, with no logic of its own.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class MiniReportInfo : INotifyPropertyChanged
    {
        public int RecordCount { get; set; }
        public int ReportId { get; set; }
        public string ReportName { get; set; }
        public string ReportText { get; set; }
        public string Sql { get; set; }
        public string TranslatedReportName { get; set; }
        public event PropertyChangedEventHandler? PropertyChanged;
    }
}
