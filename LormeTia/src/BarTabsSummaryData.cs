/*
 * Pairs a bindable collection of BarTab items with a Sql string, raising PropertyChanged with the
 * property's name only when either one is replaced by a different value.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class BarTabsSummaryData : INotifyPropertyChanged
{
    private ObservableCollection<BarTab> data = new ObservableCollection<BarTab>();
    private string sql;
    public ObservableCollection<BarTab> Data
    {
        get => data;
        set
        {
            // ObservableCollection does not override Equals, so this compares references: a new
            // collection with identical items still raises the event, while adding to the current
            // one raises nothing here.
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
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);

}
