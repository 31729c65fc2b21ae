/*
 * One built-in image entry: a display name and an integer path id, the items of
 * ButtonSettingsInfo.BuiltInImagesList.
 */
using System.ComponentModel;

namespace LormeTia;

public class BuiltInImageInfo : INotifyPropertyChanged
{
    public string? ImageName
    {
        get;
        set;
    }


    public int ImagePathID
    {
        get;
        set;
    }

    public event PropertyChangedEventHandler? PropertyChanged;
}
