/*
 * Keeps a bindable collection of GiftCardTransaction records with a Sql string, raising
 * PropertyChanged named after the property whenever either receives a different value.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class GiftCardTransactionsSummaryData : INotifyPropertyChanged
{
    private ObservableCollection<GiftCardTransaction> data = new ObservableCollection<GiftCardTransaction>();
    private string sql;
    public ObservableCollection<GiftCardTransaction> Data
    {
        get => data;
        set
        {
            // Reference equality: a freshly built collection always replaces the old one and
            // raises Data, even when it holds the same records.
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
            // Null to null or equal text returns early without notifying.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
