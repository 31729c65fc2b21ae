/*
 * Pairs a User with a DriverStatistics object and creates both on construction, so neither
 * property starts out null unless a constructor throws.
 */
using PropertyChanged;
using System;

namespace LormeTia
{
    /// <summary>
    /// Stores properties for custom driver info
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class DriverInfo
    {
        public DriverInfo()
        {
            try
            {
                UserInfo = new User();
                DriverStatistics = new DriverStatistics();
            }
            catch (Exception ex)
            {
                // A failure is logged under the ".ctor" tag and swallowed, leaving any property
                // not yet assigned null.
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, ".ctor");
            }
        }

        public DriverStatistics DriverStatistics { get; set; }
        public User UserInfo { get; set; }
    }


}
