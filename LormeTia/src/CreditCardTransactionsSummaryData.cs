/*
 * Keeps a bindable collection of CreditCardTransaction records next to a Sql string; each setter
 * stores and announces a value only when it differs from the one held.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class CreditCardTransactionsSummaryData : INotifyPropertyChanged
{
    private ObservableCollection<CreditCardTransaction> data = new ObservableCollection<CreditCardTransaction>();
    private string sql;
    public ObservableCollection<CreditCardTransaction> Data
    {
        get => data;
        set
        {
            // Reference comparison: assigning the same collection instance does nothing, while any
            // other instance, even an empty one, replaces it and raises Data.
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
            // Null to null counts as equal and raises no event.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
