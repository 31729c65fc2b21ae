using System;
using System.Globalization;
using Xamarin.Forms;

namespace LanviVel.Converters
{
    /// <summary>
    /// True when the bound value is set (for example a lookup result), false when it is null.
    /// </summary>
    public class NotNullConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture) => value != null;

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture) => value;
    }
}
