/*
 * Holds EndOfDaySummaryInfo rows together with an Sql string. Data starts as an empty observable
 * collection, so rows can be added right away.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;

public class EndOfDaySummaryData : INotifyPropertyChanged
{
    public ObservableCollection<EndOfDaySummaryInfo> Data
    {
        get;
        set;
    } = new ObservableCollection<EndOfDaySummaryInfo>();


    public string? Sql
    {
        get;
        set;
    }

    public event PropertyChangedEventHandler? PropertyChanged;
}
