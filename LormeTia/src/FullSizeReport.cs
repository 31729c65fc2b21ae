/*
 * Holds a report's category, id and name, and raises PropertyChanged only when a setter stores a
 * value different from the one held.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class FullSizeReport : INotifyPropertyChanged
    {
        private string _reportCategory;
        public string ReportCategory
        {
            get => _reportCategory;
            set
            {
                // The ordinal comparison is case-sensitive, so changing "Sales" to "sales" raises
                // the event, while assigning null twice does not.
                if (string.Equals(_reportCategory, value, System.StringComparison.Ordinal))
                    return;
                _reportCategory = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ReportCategory)));
            }
        }

        private int _reportId;
        public int ReportId
        {
            get => _reportId;
            set
            {
                // ReportId starts at 0, so setting 0 on a new object raises nothing.
                if (_reportId == value)
                    return;
                _reportId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ReportId)));
            }
        }

        private string _reportName;
        public string ReportName
        {
            get => _reportName;
            set
            {
                if (string.Equals(_reportName, value, System.StringComparison.Ordinal))
                    return;
                _reportName = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ReportName)));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// ?.Invoke makes this a no-op when nothing is subscribed.
        /// </summary>
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}
