/*
 * Wraps a bindable collection of DrawerResetLogInfo entries and a Sql string, raising
 * PropertyChanged only when a setter receives a value different from the stored one.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class DrawerResetLogSummaryData : INotifyPropertyChanged
{
    /// <summary>
    /// Initialized to an empty collection, so bindings see zero items rather than null before Data
    /// is first assigned.
    /// </summary>
    private ObservableCollection<DrawerResetLogInfo> data = new ObservableCollection<DrawerResetLogInfo>();
    private string sql;
    public ObservableCollection<DrawerResetLogInfo> Data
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
            // Case-sensitive ordinal comparison decides whether the new text counts as a change.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
