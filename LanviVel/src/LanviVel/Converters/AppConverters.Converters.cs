/*
 * Converts bound values into view-ready values for Xamarin.Forms bindings: booleans, grid row and
 * column sizes, opacities, colors or color names, icon text, image sources and currency strings.
 * Each class overrides Convert from ValueConverterBase or MultiValueConverterBase, and one also
 * overrides ConvertBack. Every conversion runs inside a try block. Any exception, such as a failed
 * cast, an index out of range or a parse error, is reported through App Center Crashes.TrackError,
 * and the converter then returns a fixed fallback value. Multi-value converters depend on the
 * order of bindings in the XAML, because they read fixed positions in the values array.
 */
using System;
using System.Globalization;
using System.Linq;
using Xamarin.Forms;

using Microsoft.AppCenter.Crashes;

namespace LanviVel.Converters
{
    /// <summary>
    /// True only for a non-null value whose text parses as a number and whose value is above zero.
    /// A numeric string such as "3" passes, while "0", "-2" and "abc" give false.
    /// </summary>
    public class StringIsNumericBooleanConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return value != null && IsNumeric(value.ToString(), NumberStyles.Any) && System.Convert.ToDouble(value) > 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }

        /// <summary>
        /// Parses with NumberStyles chosen by the caller against the current culture, so the
        /// decimal separator depends on the device locale. The parsed result is discarded; only
        /// success matters.
        /// </summary>
        public static bool IsNumeric(string input, NumberStyles numberStyle)
        {
            try
            {
                return double.TryParse(input, numberStyle,
               CultureInfo.CurrentCulture,
               out var result);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    /// <summary>
    /// Expects four bindings: two booleans at positions 0 and 1, and two lengths at positions 2 and
    /// 3 whose text is parsed as doubles. If either flag is true the first length is used,
    /// otherwise the second.
    /// </summary>
    public class BooleanToGridLengthMultiConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // customization length
                double[] lengths = new double[] { double.Parse(values[2].ToString()), double.Parse(values[3].ToString()) };
                if (values[0] == null || values[1] == null)
                {
                    // A missing flag is handled like both flags being false: the second length is
                    // returned, in absolute units.
                    return new GridLength(lengths[1], GridUnitType.Absolute);
                }
                // The non-short-circuit | casts both flags, so a non-bool in either slot throws
                // and ends in the zero-height fallback. Example: true, false, "60", "0" gives
                // GridLength(60), an absolute length.
                return (bool)values[0] | (bool)values[1] ? new GridLength(lengths[0]) : new GridLength(lengths[1]);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new GridLength(0, GridUnitType.Absolute);
            }
        }
    }

    /// <summary>
    /// Collapses a row or column when the bound text is null, DBNull or empty, and gives it one
    /// star otherwise. Whitespace-only text still counts as content here, unlike
    /// StringLengthToBoolean, which trims first.
    /// </summary>
    public class StringLengthToGridLengthStar : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (value == null || value is System.DBNull)
                {
                    return new GridLength(0, GridUnitType.Absolute);
                }
                return value.ToString().Length > 0 ? new GridLength(1, GridUnitType.Star) : new GridLength(0, GridUnitType.Absolute);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new GridLength(0, GridUnitType.Absolute);
            }
        }
    }

    /// <summary>
    /// True dims the element to 0.3 opacity and false gives full opacity. A null or non-bool value
    /// throws, is caught, and also gives full opacity.
    /// </summary>
    public class IsMiscModifierOpacity : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return (bool)value ? 0.3 : 1.0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 1.0;
            }
        }
    }

    /// <summary>
    /// A null or non-bool value goes to the catch block and yields false, not true.
    /// </summary>
    public class BooleanNotConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return !(bool)value;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }

    }

    /// <summary>
    /// Unboxes both values as int, so a boxed long or a numeric string throws and gives false.
    /// Example: 3 and 3 give true.
    /// </summary>
    public class IntegerEqualityBooleanConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return (int)values[0] == (int)values[1];
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class ItemStatusIconConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The status id must be a boxed int. Any failure, including a bad cast, returns
                // the one-character string built in the catch block.
                return Utilities.ItemStatusIcon.IconFromOrderStatusId((int)value);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 'a'.ToString();
            }
        }
    }

    /// <summary>
    /// Ignores the bound value and reports whether a debugger is attached when the binding is
    /// evaluated.
    /// </summary>
    public class DebuggerIsAttached : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return System.Diagnostics.Debugger.IsAttached;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class IntToBooleanConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return System.Convert.ToDouble(value) > 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class IntToBooleanNotConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The negation of IntToBooleanConverter for valid input: null and 0 give true. An
                // unconvertible value still lands on false through the catch.
                return !(System.Convert.ToDouble(value) > 0);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class OrderTypeColorConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The switch is reached only for a boxed int. Other numeric types and strings fall
                // through to the default color, as do ints outside 1 to 8.
                if (value is int)
                {
                    switch ((int)value)
                    {
                        case 1:
                            return Color.DimGray;
                        case 2:
                            return Color.DarkSlateBlue;
                        case 3:
                            return Color.DarkSlateGray;
                        case 4:
                            return Color.DarkOrchid;
                        case 5:
                            return Color.DarkSeaGreen;
                        case 6:
                            return Color.DarkViolet;
                        case 7:
                            return Color.DarkTurquoise;
                        case 8:
                            return Color.DarkOrange;
                    }
                }
                return Color.DarkGoldenrod;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return Color.DimGray;
            }
        }
    }

    public class StarToGridLengthConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Unboxes directly as double, so a boxed int such as 2 throws and gives a
                // zero-star length instead of two stars.
                return new GridLength((double)value, GridUnitType.Star);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new GridLength(0, GridUnitType.Star);
            }
        }
    }

    /// <summary>
    /// True gives one star and false collapses to zero. An invalid value is caught and falls back
    /// to one star, which keeps the element visible.
    /// </summary>
    public class BoolToGridLengthStarConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if ((bool)value)
                {
                    return new GridLength(1, GridUnitType.Star);
                }
                else
                {
                    return new GridLength(0, GridUnitType.Absolute);
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new GridLength(1, GridUnitType.Star);
            }
        }
    }

    /// <summary>
    /// Collapses to zero only when some binding is an explicit false. Null bindings are skipped,
    /// and an empty array keeps the full star.
    /// </summary>
    public class BoolToGridLengthStarMultiConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                bool canleave = true;

                // Stops at the first false. A non-bool value after that point is never cast.
                foreach (var value in values)
                {
                    if (value != null && (bool)value == false)
                    {
                        canleave = false;
                        break;
                    }
                }
                return canleave ? new GridLength(1, GridUnitType.Star) : new GridLength(0, GridUnitType.Absolute);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new GridLength(1, GridUnitType.Star);
            }
        }
    }

    /// <summary>
    /// Logical AND over all bindings in which a null counts as false. An empty array returns true.
    /// </summary>
    public class BooleanMultiConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {


                foreach (var value in values)
                {
                    if (value == null || (bool)value == false)
                    {
                        return false;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new GridLength(1, GridUnitType.Star);
            }
        }
    }

    /// <summary>
    /// The negation of BooleanMultiConverter: true as soon as any binding is null or false. An
    /// empty array gives false.
    /// </summary>
    public class BooleanMultiConverterNOT : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                foreach (var value in values)
                {
                    if (value == null || (bool)value == false)
                    {
                        return true;
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    /// <summary>
    /// Enabled only when position 0 is true and position 1 is false. A null in either slot is read
    /// as false, so a missing first value disables the button.
    /// </summary>
    public class TimeClockButtonEnabledMultiConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                bool pincodeResult = values[0] != null ? (bool)values[0] : false;
                bool loadingResult = values[1] != null ? (bool)values[1] : false;
                return pincodeResult && !loadingResult;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    /// <summary>
    /// Returns null for null or DBNull, which leaves the image empty. Otherwise the value must be a
    /// byte array.
    /// </summary>
    public class ByteArrayToImageSource : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {


                if (value == null || value is System.DBNull)
                {
                    return null;
                }
                byte[] imageAsBytes = (byte[])value;
                // The factory opens a new MemoryStream over the same array each time it is called,
                // so the image can be decoded again without sharing a consumed stream.
                return ImageSource.FromStream(() => new System.IO.MemoryStream(imageAsBytes) { Position = 0 });
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return null;
            }
        }
    }

    /// <summary>
    /// Type 2 gives a fixed 75-unit absolute length and every other int collapses to zero. A bad
    /// value falls back to 75, so the space stays visible.
    /// </summary>
    public class ImageTypeToGridLength : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return (int)value == 2 ? new GridLength(75, GridUnitType.Absolute) : new GridLength(0, GridUnitType.Absolute);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new GridLength(75, GridUnitType.Absolute);
            }
        }
    }

    public class ImageTypeToBooleanConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Must be a boxed int. Zero or negative gives false, and a failed cast is caught
                // and gives true.
                return (int)value > 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return true;
            }
        }
    }

    public class StringLengthToBoolean : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Null becomes empty text, and trimming makes whitespace-only text count as empty.
                // A non-string value fails the cast and gives false.
                return (value != null ? (string)value : string.Empty).Trim().Length > 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class StringLengthToBooleanNot : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The inverse test, but the catch also returns false, so a non-string value is
                // false from both this converter and StringLengthToBoolean.
                return (value != null ? (string)value : string.Empty).Trim().Length <= 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class IntegerEqualsOneNotBoolean : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Null is read as 0, so it gives true. Only a boxed int equal to 1 gives false.
                return !((value != null ? (int)value : 0) == 1);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class GreaterThanZeroBoolean : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return (value != null ? System.Convert.ToDouble(value) : 0) > 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class EqualsZeroBoolean : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Null is read as 0 and gives true. Non-int values fail the unbox and give false.
                return (value != null ? (int)value : 0) == 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class GreaterThanZeroBooleanNot : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Uses an int unbox, unlike GreaterThanZeroBoolean, so a double or a string throws
                // and gives false even when it is zero or negative.
                return (value != null ? (int)value : 0) <= 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class IntGreaterThanZero : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Returns a number clamped to at least 1, and null counts as 1. Convert.ToInt32
                // rounds doubles to the nearest integer, with halves going to the even one.
                // Example: 0.4 rounds to 0, which is clamped to 1, while -3 also gives 1 and 5
                // stays 5.
                int intOnlyValue = value != null ? System.Convert.ToInt32(value) : 1;
                return intOnlyValue > 0 ? intOnlyValue : 1;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class GreaterThanOneBoolean : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Null is read as 1, which is not above 1, so it gives false. Example: 2 gives
                // true.
                return (value != null ? (int)value : 1) > 1;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class IntNotEqualTo99999Converter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Compares the text form, so a boxed int 99999 and the string "99999" are treated
                // alike. Null gives false.
                return value != null && value.ToString() != "99999";
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class GuestHeaderVisibleConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Visible only when both bindings are present, the first is not the 99999 text,
                // and the second, cast to bool, is true.
                if(values[0] == null || values[1] == null)
                {
                    return false;
                }
                return values[0].ToString() != "99999" && (bool)values[1];
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class IntEquality : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Clamps like IntGreaterThanZero, but uses an int unbox, so a double or a string
                // throws and gives false.
                int intOnlyValue = value != null ? (int)value : 1;
                return intOnlyValue > 0 ? intOnlyValue : 1;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    /// <summary>
    /// Expects five bindings: a mode string, two integer texts to compare, and the two results to
    /// choose between. It returns one of the last two as text, and Color.Transparent for a wrong
    /// count, any null, or any failure.
    /// </summary>
    public class IntegerToTwoColorMultiConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {

                if (values != null && values.Length == 5)
                {
                    // Maps each value to its text or null and requires every one to be non-null
                    // before going on.
                    if (values.Select(x => { if (x == null) { return null; } else { return x.ToString(); } }).All(x => x != null))
                    {
                        // The first value is cast to string, so a non-string mode throws and
                        // yields Transparent through the catch.
                        if((string)values[0] == "e")
                        {
                            var checkInt = 0;

                            // The text "1-4" in the third slot is read as 1. The assignment writes
                            // into the values array passed to the converter.
                            if (values[2].ToString() == "1-4")
                            {
                                values[2] = "1";
                            }

                            // In mode "e", a match returns position 3. Example: "e", "1", "1-4",
                            // "Red", "Gray" gives "Red". A non-numeric second value fails TryParse
                            // and returns position 4 instead of throwing.
                            if (int.TryParse(values[1].ToString(), out checkInt) && int.Parse(values[1].ToString()) == int.Parse(values[2].ToString()))
                            {
                                return values[3].ToString();
                            }
                            else
                            {
                                return values[4].ToString();
                            }
                        }
                        else
                        {
                            // In every other mode the choice is reversed: unequal numbers give
                            // position 3 and equal numbers give position 4. Here int.Parse has no
                            // guard, so non-numeric text goes to the catch.
                            if (int.Parse(values[1].ToString()) != int.Parse(values[2].ToString()))
                            {
                                return values[3].ToString();
                            }
                            else
                            {
                                return values[4].ToString();
                            }
                        }

                       
                    }
                    else
                    {
                        return Color.Transparent;
                    }
                }
                return Color.Transparent;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return Color.Transparent;
            }
        }
    }

    /// <summary>
    /// Positions 0 and 1 are compared as text, so a boxed 3 and the string "3" match. The two
    /// colors at positions 2 and 3 are returned as bound, without conversion.
    /// </summary>
    public class IntEqualityMultiButtonColorConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (values[0] == null || values[1] == null)
                {
                    return values[2];//notSelected
                }

                if (values[0].ToString() == values[1].ToString())
                {
                    return values[3];//selected
                }
                else
                {
                    return values[2];//notSelected
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "DimGray";
            }
        }
    }

    public class BooleanMultiColorConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Any casing of "true" selects position 1. Null, false or other text selects
                // position 2.
                if (values[0] != null && values[0].ToString().ToLower() == "true")
                {
                    return values[1];//selected
                }
                else
                {
                    return values[2];//notSelected
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "DimGray";
            }
        }
    }

    /// <summary>
    /// Casts position 0 to bool and compares it with position 1 read as text. Positions 2 and 3
    /// must be strings, because they are cast before being checked.
    /// </summary>
    public class BoolEqualityMultiButtonColorConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (values[0] == null || values[1] == null)
                {
                    return values[2];//notSelected
                }

                // Any casing of the text "true", including a boxed bool true, counts as true.
                var booleanValue = string.Equals(values[1].ToString(), "true", StringComparison.OrdinalIgnoreCase);

                if ((bool)values[0] == booleanValue)
                {

                    // If MiscUtilities.IsColorNotAsync rejects the bound text, a fixed color name
                    // is returned in its place.
                    if (PosExtensions.Utilities.MiscUtilities.IsColorNotAsync((string)values[3]))
                    {
                        return values[3];//selected

                    }
                    else
                    {
                        return "DarkSlateGray";//selected color not found
                    }
                }
                else
                {
                    if (PosExtensions.Utilities.MiscUtilities.IsColorNotAsync((string)values[2]))
                    {
                        return values[2];//notSelected
                    }
                    else
                    {
                        return "LightSlateGray";//notSelected color not found
                    }
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "DimGray";
            }
        }
    }

    public class ReceiptButtonBackgroundColor : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // A null value counts as false. A non-bool value throws and also gives the false
                // color.
                return value != null && (bool)value ? "DarkGreen" : "Gray";
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "Gray";
            }
        }
    }

    public class ReceiptButtonForegroundColor : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Mirrors ReceiptButtonBackgroundColor, with the same null and failure handling.
                return value != null && (bool)value ? "White" : "DimGray";
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "DimGray";
            }
        }
    }

    /// <summary>
    /// Position 0 is the amount and position 1 is the caption. The result is the caption, a space,
    /// then the amount in currency format.
    /// </summary>
    public class DoubleToCurrencyWithCaptionConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (values[0] != null && values[1] != null)
                {
                    string caption = values[1].ToString();
                    string doubleValue = values[0].ToString();
                    string space = " ";
                    // Both the parse and the "C" format use the current culture. Example: caption
                    // "Total" with 12.5 gives "Total $12.50" under US English, and a missing value
                    // gives empty text.
                    var amount = System.Convert.ToDouble(doubleValue);
                    return caption + space + amount.ToString("C");
                }
                else
                {
                    return string.Empty;
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return string.Empty;
            }
        }
    }

    /// <summary>
    /// Formats any value whose text parses as a decimal with the current culture's currency format.
    /// Null gives empty text, and a parse failure gives zero in currency format.
    /// </summary>
    public class CurrencyConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (value == null)
                {
                    return string.Empty;
                }
                else
                {
                    return decimal.Parse(value.ToString()).ToString("C");
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return decimal.Parse(0.ToString()).ToString("C");
            }
        }
        /// <summary>
        /// Reads typed input as a count of cents: every non-digit is removed and the remaining
        /// integer is divided by 100. Example: "$12.34" becomes "1234", which gives 12.34.
        /// </summary>
        public override object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Removing non-digits also removes a minus sign, so "-5.00" gives 5.00. A null
                // value throws and returns null through the catch.
                string intOnlyInputString = System.Text.RegularExpressions.Regex.Replace(value.ToString(), @"\D", "");

                if (intOnlyInputString.Length <= 0)
                {
                    return decimal.Zero;
                }

                // More digits than a long can hold make TryParse fail, and the result is zero.
                if (!long.TryParse(intOnlyInputString, out long outPut))
                {
                    return decimal.Zero;
                }

                if (outPut <= 0)
                {
                    // Input made only of zeros, such as "000", parses to 0 and returns zero here.
                    return decimal.Zero;
                }

                return (decimal)outPut / 100;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return null;
            }
        }
    }

    /// <summary>
    /// Gives 0.45 star when any binding is a positive number, and zero star when none is. A failure
    /// falls back to 0.45 star, which keeps the column shown.
    /// </summary>
    public class CurrentOrderAmountGreaterThanZeroColumnWidthConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {

                foreach (var value in values)
                {
                    // Same three checks as StringIsNumericBooleanConverter, applied to each
                    // binding in turn. The first positive value ends the loop.
                    if (value != null && IsNumeric(value.ToString(), NumberStyles.Any) && System.Convert.ToDouble(value) > 0)
                    {
                        // slightly larger to recognize the grid lines
                        return new GridLength(0.45, GridUnitType.Star);
                    }
                }
                return new GridLength(0, GridUnitType.Star);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return new GridLength(0.45, GridUnitType.Star );
            }
        }

        /// <summary>
        /// Same current-culture parse test as StringIsNumericBooleanConverter.IsNumeric, kept as a
        /// separate copy in this class.
        /// </summary>
        public static bool IsNumeric(string input, NumberStyles numberStyle)
        {
            try
            {
                return double.TryParse(input, numberStyle, CultureInfo.CurrentCulture, out var result);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
    }

    public class SelectionBoolToBackgroundColorConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // True gives a yellow background and false gives white. A null or non-bool value
                // is caught and also gives white.
                return (bool)value ? Color.Yellow : Color.White;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return Color.White;
            }
        }


    }
}
