/*
 * Holds a bindable collection of CashDropInfo entries and a Sql string, notifying subscribers
 * through PropertyChanged when either property is set to a new value.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class CashDropsSummaryData : INotifyPropertyChanged
{
    /// <summary>
    /// Begins as an empty collection, not null, so code reading Data before any assignment can
    /// enumerate it.
    /// </summary>
    private ObservableCollection<CashDropInfo> data = new ObservableCollection<CashDropInfo>();
    private string sql;
    public ObservableCollection<CashDropInfo> Data
    {
        get => data;
        set
        {
            if (object.Equals(data, value))
                return;
            data = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Data)));
        }
    }
    public string Sql
    {
        get => sql;
        set
        {
            // Ordinal, case-sensitive check; a text differing only in letter case is stored and
            // announced.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }

    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
