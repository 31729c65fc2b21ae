/*
 * Holds a bindable collection of EmployeeBankDepositInfo entries and a Sql string, announcing each
 * replacement through PropertyChanged under the matching property name.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;
public class EmployeeBankDepositsSummaryData : INotifyPropertyChanged
{
    private ObservableCollection<EmployeeBankDepositInfo> data = new ObservableCollection<EmployeeBankDepositInfo>();
    private string sql;
    public ObservableCollection<EmployeeBankDepositInfo> Data
    {
        get => data;
        set
        {
            // Compares by reference, so handing back the same instance after changing its items
            // raises nothing here; the collection's own events report those edits.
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
            // Identical text returns before assignment, so no event fires.
            if (string.Equals(sql, value, StringComparison.Ordinal))
                return;
            sql = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Sql)));
        }
    }
    public event PropertyChangedEventHandler? PropertyChanged;
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs) => PropertyChanged?.Invoke(this, eventArgs);
}
