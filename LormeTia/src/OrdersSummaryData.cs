/*
 * Pairs a bindable collection of Ticket items with a Sql string; both setters raise
 * PropertyChanged only on a real change of value.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class OrdersSummaryData : INotifyPropertyChanged
{
    private ObservableCollection<Ticket> data = new ObservableCollection<Ticket>();
    private string sql;
    public ObservableCollection<Ticket> Data
    {
        get => data;
        set
        {
            // Same-instance assignment returns early; any different instance, including null, is
            // stored and reported under Data.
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
            // Unchanged text returns without notifying subscribers.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
