/*
 * Holds a bindable collection of Transaction records and a Sql string, each setter storing and
 * announcing a value only when it differs from the one held.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class TransactionsSummaryData : INotifyPropertyChanged
{
    /// <summary>
    /// Initialized to an empty collection, so Data is non-null until a caller assigns null.
    /// </summary>
    private ObservableCollection<Transaction> data = new ObservableCollection<Transaction>();
    private string sql;
    public ObservableCollection<Transaction> Data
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
            // Equal text, or null replacing null, returns early and raises nothing.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
