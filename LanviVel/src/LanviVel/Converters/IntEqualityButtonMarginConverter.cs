using Microsoft.AppCenter.Crashes;
using System;
using System.Globalization;
using Xamarin.Forms;

namespace LanviVel.Converters
{
    /// <summary>
    /// Takes the width of a row of buttons and the width of the page around it and gives the
    /// margin that centres the row while it is narrower than the page; a row as wide as the page
    /// or wider gets no margin, so it can scroll.
    /// </summary>
    public class IntEqualityButtonMarginConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (values == null || values.Length < 2) return new Thickness(0);
                var buttonsWidth = System.Convert.ToDouble(values[0], culture);
                var pageWidth = System.Convert.ToDouble(values[1], culture);
                if (buttonsWidth <= 0 || pageWidth <= buttonsWidth) return new Thickness(0);
                return new Thickness((pageWidth - buttonsWidth) / 2, 0, 0, 0);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new Thickness(0);
            }
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture) => null;
    }
}
