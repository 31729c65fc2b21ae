/*
 * Holds six device-description strings as bindable properties. Each setter compares the incoming
 * value with the stored one using ordinal comparison, and only when they differ does it store the
 * value and raise PropertyChanged through ObservableObject. Bindings therefore refresh only on
 * real changes.
 */
using CommunityToolkit.Mvvm.ComponentModel;
using System;

public class AndroidDeviceInfo : ObservableObject
{
    /// <summary>
    /// Backing fields start as null until a setter assigns them, and the getters return them
    /// unchanged.
    /// </summary>
    private string deviceModel;
    private string manufacturer;
    private string deviceName;
    private string versionString;
    private string platform;
    private string deviceIdiom;

    /// <summary>
    /// The ordinal check is case-sensitive, so changing "pixel" to "Pixel" raises a notification.
    /// Assigning null over null does not, because string.Equals treats two nulls as equal.
    /// </summary>
    public string DeviceModel { get { return deviceModel; } set { if (string.Equals(deviceModel, value, StringComparison.Ordinal)) { return; } deviceModel = value; OnPropertyChanged(nameof(DeviceModel)); } }
    public string Manufacturer { get { return manufacturer; } set { if (string.Equals(manufacturer, value, StringComparison.Ordinal)) { return; } manufacturer = value; OnPropertyChanged(nameof(Manufacturer)); } }
    public string DeviceName { get { return deviceName; } set { if (string.Equals(deviceName, value, StringComparison.Ordinal)) { return; } deviceName = value; OnPropertyChanged(nameof(DeviceName)); } }
    public string VersionString { get { return versionString; } set { if (string.Equals(versionString, value, StringComparison.Ordinal)) { return; } versionString = value; OnPropertyChanged(nameof(VersionString)); } }
    public string Platform { get { return platform; } set { if (string.Equals(platform, value, StringComparison.Ordinal)) { return; } platform = value; OnPropertyChanged(nameof(Platform)); } }
    public string DeviceIdiom { get { return deviceIdiom; } set { if (string.Equals(deviceIdiom, value, StringComparison.Ordinal)) { return; } deviceIdiom = value; OnPropertyChanged(nameof(DeviceIdiom)); } }
}
