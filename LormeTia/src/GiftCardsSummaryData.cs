/*
 * Holds a bindable collection of GiftCard items and a Sql string, notifying subscribers by
 * property name when a setter stores a value different from the current one.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class GiftCardsSummaryData : INotifyPropertyChanged
{
    /// <summary>
    /// Starts empty rather than null, so enumerating Data is possible before any assignment.
    /// </summary>
    private ObservableCollection<GiftCard> data = new ObservableCollection<GiftCard>();
    private string sql;
    public ObservableCollection<GiftCard> Data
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
            // Ordinal, case-sensitive comparison; a differing string replaces the field and raises
            // Sql.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
