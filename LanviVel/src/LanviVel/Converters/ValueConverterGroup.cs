using System;
using System.Collections.Generic;
using System.Globalization;
using Xamarin.Forms;

namespace LanviVel.Converters
{
    /// <summary>
    /// Runs the converters it holds one after the other, each on the result of the one before;
    /// the XAML that declares the group lists them as its children.
    /// </summary>
    public class ValueConverterGroup : List<IValueConverter>, IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            foreach (var converter in this)
            {
                value = converter.Convert(value, targetType, parameter, culture);
            }
            return value;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            for (var i = Count - 1; i >= 0; i--)
            {
                value = this[i].ConvertBack(value, targetType, parameter, culture);
            }
            return value;
        }
    }
}
