/*
 * Holds UserAccessLogInfo rows with an Sql string. Data is created empty at construction, so
 * readers get an empty list rather than null before any rows are added.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;

public class UserAccessSummaryData : INotifyPropertyChanged
{
    public ObservableCollection<UserAccessLogInfo> Data
    {
        get;
        set;
    } = new ObservableCollection<UserAccessLogInfo>();


    public string? Sql
    {
        get;
        set;
    }

    public event PropertyChangedEventHandler? PropertyChanged;
}
