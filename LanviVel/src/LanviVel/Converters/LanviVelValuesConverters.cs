/*
 * Value converters for Xamarin.Forms bindings that turn bound values into display text, opacities,
 * booleans and image sources. Each Convert runs inside try/catch, reports any exception through
 * Crashes.TrackError and returns a fixed fallback rather than throwing into the binding.
 * Single-value converters inherit a ConvertBack that returns the value unchanged, and multi-value
 * converters inherit one that returns null. The culture argument is never read; text work uses the
 * thread's current culture.
 */
using LanviVel.ViewModels;
using Microsoft.AppCenter.Crashes;
using System;
using System.Globalization;
using System.IO;
using Xamarin.Forms;

namespace LanviVel.Converters
{
    public abstract class ValueConverterBase : IValueConverter
    {
        public abstract object Convert(object value, Type targetType, object parameter, CultureInfo culture);

        /// <summary>
        /// Two-way bindings get the target value back exactly as it came in.
        /// </summary>
        public virtual object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture) => value;
    }

    public abstract class MultiValueConverterBase : IMultiValueConverter
    {
        public abstract object Convert(object[] values, Type targetType, object parameter, CultureInfo culture);
        public object[] ConvertBack(object value, System.Type[] targetTypes, object parameter, CultureInfo culture) => null;
    }

    public class ToUpperConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Formatting through "{0}" turns null into an empty string, so null takes the
                // empty branch instead of throwing.
                string strValue = string.Format("{0}", value);
                if (!string.IsNullOrEmpty(strValue))
                {
                    return strValue.ToUpper();
                }
                else
                {
                    return string.Empty;
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "-";
            }
        }
    }

    public class CombineStringsConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // One null input blanks the whole result, e.g. ["Table", null] gives an empty
                // string.
                foreach(var item in values)
                {
                    if (item == null)
                    {
                        return string.Empty;
                    }
                }
                var returnValue = string.Empty;
                foreach(var item in values)
                {
                    // Each item gets one trailing space and Trim removes the last one, so
                    // ["Table", 5] gives "Table 5"; an empty array gives an empty string.
                    returnValue += item.ToString() + " ";
                }
                return returnValue.Trim();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return string.Empty;
            }
        }
    }

    public class CombineStringsToUpperConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                foreach (var item in values)
                {
                    if (item == null)
                    {
                        return string.Empty;
                    }
                }
                var returnValue = string.Empty;
                foreach (var item in values)
                {
                    returnValue += item.ToString() + " ";
                }
                // This uses the same joining and null rule, upper-casing before trimming, so
                // ["bar", "tab"] gives "BAR TAB".
                return returnValue.ToUpper().Trim();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return string.Empty;
            }
        }
    }

    /// <summary>
    /// We need to output the opposite of Or, so return false if both values are not null and either of them is true, otherwise true
    /// </summary>
    public class BooleanOrToBooleanMultiConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Needs at least two values; fewer throw into the catch, which also returns true.
                // Traced: (false, true) gives false, (false, false) gives true, and (null, true)
                // gives true because the null skips the test.
                if (values[0] != null && values[1] != null)
                {
                    if ((bool)values[0] || (bool)values[1])
                    {
                        return false;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return true;
            }
        }
    }

    public class TableStatusOpacityMultiConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (values[0] == null || values[1] == null)
                {
                    return 1;
                }
                // The casts require boxed ints, otherwise the catch returns 0.5; 3 and 3 give 1.0,
                // while 3 and 4 give 0.5.
                return (int)values[0] == (int)values[1] ? 1.0 : 0.5;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 0.5;
            }
        }
    }

    public class ColumnWidthGreaterThanZero : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                var IncomingValue = (GridLength)value;
                // The double constructor makes an absolute length, so only an absolute width of
                // zero yields false; a value that isn't a GridLength throws and the catch returns
                // true.
                var ZeroValue = new GridLength(0d);

                return !IncomingValue.Equals(ZeroValue);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return true;
            }
        }
    }

    public class TableStatusKeyOpacityConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if(values[0] == null || values[1] == null)
                {
                    return 0.8;
                }
                // Equal ints give 1.0; mismatches, nulls and non-int inputs all give 0.8.
                return (int)values[0] == (int)values[1] ? 1.0 : 0.8;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 0.8;
            }
        }
    }

    public class ImageToByteArrayConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                ImageSource returnValue = null;
                if (value != null)
                {
                    byte[] imageAsBytes = (byte[])value;
                    // The lambda opens a new MemoryStream over the same bytes each time the source
                    // asks for a stream; null input leaves the returned source null.
                    returnValue = ImageSource.FromStream(() => new MemoryStream(imageAsBytes));
                }
                return returnValue;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new Byte[] { };
            }
        }
    }

    public class GratuityPercentageTextConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (value != null && IsNumeric(value.ToString(), NumberStyles.Any) && System.Convert.ToDouble(value) > 0)
                {
                    // The value is treated as a fraction, so 0.25 becomes 25 and shows as "25%".
                    var number = System.Convert.ToDouble(value) * 100;
                    return number.ToString() + "%";
                }
                return "ERROR";
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "ERROR";
            }
        }

        public static bool IsNumeric(string input, NumberStyles numberStyle)
        {
            try
            {
                double result;
                // TryParse signals failure by returning false rather than throwing; the parsed
                // number is discarded.
                return Double.TryParse(input, numberStyle, NumberFormatInfo.CurrentInfo, out result);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }
}
