using Microsoft.AppCenter.Crashes;
using System;
using System.Globalization;
using Xamarin.Forms;

namespace LanviVel.Converters
{
    /// <summary>
    /// Shows a people title (Mr, Mrs, Dr ...) in the title suggestions, cut to the length given
    /// as the parameter (20 characters when none is given) so that every suggestion fits its row.
    /// </summary>
    public class PeopleTitleLengthConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                var text = value?.ToString() ?? string.Empty;
                var maxLength = parameter != null ? System.Convert.ToInt32(parameter, culture) : 20;
                return text.Length > maxLength ? text.Substring(0, maxLength) : text;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return string.Empty;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture) => value;
    }
}
