using Microsoft.AppCenter.Crashes;
using System;
using System.Globalization;
using Xamarin.Forms;

namespace LanviVel.Converters
{
    /// <summary>
    /// True when the bound text has something in it, so a caption shows only where the text it
    /// goes with is set; null or empty text gives false.
    /// </summary>
    public class BoolNullOrEmptyConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return !string.IsNullOrEmpty(value as string);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture) => value;
    }
}
