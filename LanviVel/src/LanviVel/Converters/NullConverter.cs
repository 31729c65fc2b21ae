using System;
using System.Globalization;
using Xamarin.Forms;

namespace LanviVel.Converters
{
    /// <summary>
    /// True when the bound value is null (nothing looked up yet), false when it is set.
    /// </summary>
    public class NullConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture) => value == null;

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture) => value;
    }
}
