/*
 * Exposes a bindable collection of DeliveryInfo entries and a Sql string, each raising
 * PropertyChanged named after itself when replaced by a different value.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class DeliveriesSummaryData : INotifyPropertyChanged
{
    private ObservableCollection<DeliveryInfo> data = new ObservableCollection<DeliveryInfo>();
    private string sql;
    public ObservableCollection<DeliveryInfo> Data
    {
        get => data;
        set
        {
            // Only swapping the collection instance raises Data here; item additions and removals
            // are reported by the ObservableCollection's own change events.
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
            // Same text as already held returns early, so repeated assignments notify once.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
