/*
 * Exposes a bindable collection of PaidOutTransaction records and a Sql string, raising
 * PropertyChanged with the property's name whenever either is replaced by a different value.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class PayoutsSummaryData : INotifyPropertyChanged
{
    private ObservableCollection<PaidOutTransaction> data = new ObservableCollection<PaidOutTransaction>();
    private string sql;
    public ObservableCollection<PaidOutTransaction> Data
    {
        get => data;
        set
        {
            // Compares references, so changing items inside the current collection is not reported
            // here; only replacing the instance raises Data.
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
            // Ordinal check makes a change of letter case alone count as a new value.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
