namespace LormeTia;

using PropertyChanged;
using System.ComponentModel;

/// <summary>
/// Table info for database file backup
/// </summary>
[AddINotifyPropertyChangedInterface]
public class DatabaseTableInfo
{
    /// <summary>
    /// Table name
    /// </summary>
    public string TableName { get; set; }

    /// <summary>
    /// Table name as displayed on-screen
    /// </summary>
    public string DisplayName { get; set; }

    /// <summary>
    /// Indicates whether a table is checked
    /// </summary>
    public bool IsChecked { get; set; }

} // end public class DatabaseTableInfo : INotifyPropertyChanged
