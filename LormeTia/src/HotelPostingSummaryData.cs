/*
 * Holds RoomCharge rows with an Sql string. The collection expression [] creates Data empty at
 * construction.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia;

public class HotelPostingSummaryData : INotifyPropertyChanged
{
   
    public ObservableCollection<RoomCharge> Data { get; set; } = [];


    public string? Sql { get; set; }

    public event PropertyChangedEventHandler? PropertyChanged;
}
