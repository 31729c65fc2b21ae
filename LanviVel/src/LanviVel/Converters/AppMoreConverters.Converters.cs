/*
 * Value converters for Xamarin.Forms bindings that turn view-model values into visibility flags,
 * opacities, colors, font sizes, margins, geometries and text. Each class overrides Convert from
 * ValueConverterBase or MultiValueConverterBase. It takes either one bound value or an array of
 * values whose meaning depends on their position. Every Convert wraps its work in try/catch, so a
 * bad cast or parse gives a fallback value instead of an exception in the binding, and most of the
 * catch blocks also report the exception to App Center with Crashes.TrackError. The converters
 * share no state, and several create a new ColorTypeConverter or PathGeometryConverter on each
 * call to parse color names and path markup.
 */
using LormeTia;
using Microsoft.AppCenter.Crashes;
using System;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;
using Xamarin.Forms;
using Xamarin.Forms.Shapes;
using Xamarin.Forms.Xaml;

namespace LanviVel.Converters
{
    /// <summary>
    /// Reports whether a button of the bound image type shows its text. The text-only type and the
    /// three image-and-text types give true, and every other type gives false.
    /// </summary>
    public class ImageTypeToTextVisibleConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The value is unboxed straight to int, so a null or a boxed value of another
                // type, such as a string or a long, throws here, and the catch turns that into
                // false.
                if ((int)value == (int)Enums.ButtonImageType.TextOnly ||
                    (int)value == (int)Enums.ButtonImageType.VectorImageAndText ||
                    (int)value == (int)Enums.ButtonImageType.BitmapImageAndText ||
                    (int)value == (int)Enums.ButtonImageType.BuiltInImageAndText)
                {
                    return true;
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

    public class RecallOrderSelectedBorderWidthConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Both entries are cast to int, so a null, a non-int entry or an array with fewer
                // than two entries throws, is logged and also gives 0.
                int recallOrderStatusId = (int)values[0];
                int currentCheckStatusId = (int)values[1];

                return 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 0;
            }
        }
    }

    /// <summary>
    /// Dims a recall-order control to 0.2 opacity unless values[0] matches values[1] or values[1]
    /// is 0.
    /// </summary>
    public class RecallOrderOpacityConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // A missing value on either side dims the control.
                if (values[0] == null || values[1] == null)
                    return 0.2D;

                // For example, 5 and 0 give 1, 5 and 5 give 1, and 5 and 7 give 0.2.
                if ((int)values[1] == 0 || (int)values[0] == (int)values[1]) // If no order, or order = currect order then enable
                    return 1;

                return 0.2D;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                // A failed cast leaves the control fully opaque rather than dimmed.
                return 1;
            }
        }
    }

    public class ZeroToOpacityPoint2Converter : ValueConverterBase
    {
        // Used to make buttons grayish if not enabled
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // A null is replaced by 0.2 before conversion, and 0.2 is positive, so null gives
                // full opacity 1. Zero or any negative number gives 0.2, so "3" gives 1 and "0"
                // gives 0.2, while non-numeric text throws and the catch returns 1.
                return System.Convert.ToDouble(value ?? 0.2) > 0 ? 1 : 0.2D;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 1;
            }
        }
    }

    /// <summary>
    /// Picks one of two color strings depending on whether two values are equal as integers. It
    /// returns values[2] when they match and values[3] otherwise.
    /// </summary>
    public class TwoValueEqualityMultiButtonColorConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // ConvertFromInvariantString accepts named colors such as "Red" as well as hex
                // strings such as "#FF0000".
                var colorConverter = new ColorTypeConverter();


                // A missing entry in any of the four positions gives DarkGray.
                if (values[0] == null || values[1] == null || values[2] == null || values[3] == null)
                    return (Color)colorConverter.ConvertFromInvariantString("DarkGray");

                // Both sides go through ToString and int.Parse, so 5 and "5" match, while text
                // such as "5.0" throws and falls back to DarkGray.
                if (int.Parse(values[0].ToString()) == int.Parse(values[1].ToString()))
                    return (Color)colorConverter.ConvertFromInvariantString(values[2].ToString());
                else
                    return (Color)colorConverter.ConvertFromInvariantString(values[3].ToString());
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return (Color)new ColorTypeConverter().ConvertFromInvariantString("DarkGray");
            }
        }
    }

    /// <summary>
    /// Works like the integer version but compares the values' text, and any missing entry gives
    /// Transparent.
    /// </summary>
    public class StringEqualityMultiButtonColorConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                var colorConverter = new ColorTypeConverter();


                if (values[0] == null || values[1] == null || values[2] == null || values[3] == null)
                    return (Color)colorConverter.ConvertFromInvariantString("Transparent");

                // The string comparison is ordinal, so 5 and "5" match but "5" and "05" do not.
                if (values[0].ToString() == values[1].ToString())
                    return (Color)colorConverter.ConvertFromInvariantString(values[2].ToString());
                else
                    return (Color)colorConverter.ConvertFromInvariantString(values[3].ToString());
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return (Color)new ColorTypeConverter().ConvertFromInvariantString("Transparent");
            }
        }
    }

    public class StringToBrushConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Parses the value's text as a Color. A null value throws on ToString, and text
                // the parser cannot read also ends in the catch, which returns Transparent.
                return (Color)new ColorTypeConverter().ConvertFromInvariantString(value.ToString());
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return (Color)new ColorTypeConverter().ConvertFromInvariantString("Transparent");
            }
        }
    }

    public class MyOrdersOpenOrdersIconConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The two strings are font glyph characters chosen by whether the check is Open; any
                // other status, and any failure, gives the second glyph.
                return (int)value == (int)GuestCheckStatus.Open ? "\uf2bd" : "\uf0c0";
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "\uf0c0";
            }
        }
    }

    /// <summary>
    /// Gives Red while values[0] is true and otherwise the color named by values[1].
    /// </summary>
    public class ButtonSelectedRedBackgroundConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {

                if (values[0] == null || values[1] == null) return "DarkSlateGray";

                var colorConverter = new ColorTypeConverter();

                // The (bool) unboxing needs a boxed bool, so any other type throws and the catch
                // shows Red.
                if ((bool)values[0] == true) return (Color)colorConverter.ConvertFromInvariantString("Red");
                else return (Color)colorConverter.ConvertFromInvariantString(values[1].ToString());
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return (Color)new ColorTypeConverter().ConvertFromInvariantString("Red");
            }
        }
    }

    /// <summary>
    /// Enables the button only when both bound values are positive integers.
    /// </summary>
    public class VoidButtonEnabledConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The non-short-circuit | still checks both entries, and a null in either one
                // disables the button.
                if (values[0] == null | values[1] == null) return false;
                // For example, 3 and 1 give true, while 3 and 0 give false.
                return (int)values[0] > 0 && (int)values[1] > 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                // A cast failure, such as a value that is not a boxed int, enables the button
                // rather than disabling it.
                return true;
            }
        }
    }

    /// <summary>
    /// Tells whether any check in the bound collection already has the guest ID given in values[1].
    /// </summary>
    public class GuestIdInUseConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (values[0] == null | values[1] == null) return false;
                // values[0] must be an ObservableCollection<GuestCheck>. Any other type fails the
                // cast, and the result is false.
                ObservableCollection<GuestCheck> observableCollection = (ObservableCollection<GuestCheck>)values[0];
                // The ID is parsed from text, so both an int and its string form work.
                int guestId = Int32.Parse(values[1].ToString());

                // The loop stops at the first match, and an empty collection gives false.
                foreach (GuestCheck guestCheck in observableCollection)
                {
                    if (guestCheck.GuestID == guestId)
                        return true;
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
    /// Converts a System.Drawing color name, such as "Red", into a Xamarin.Forms Color through its
    /// ARGB hex form.
    /// </summary>
    public class NamedColorConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (value == null) return Color.Transparent;
                // ToArgb packs alpha into the top byte. Opaque Red gives 0xFFFF0000, which
                // "{0:x8}" prints as "ffff0000", and FromHex reads that as ARGB. An unknown name
                // gives 0, printed as "00000000", which has zero alpha.
                int color = System.Drawing.Color.FromName(value.ToString()).ToArgb();
                // x8 always yields eight digits with alpha first, so a zero alpha is kept.
                return Color.FromHex(string.Format("{0:x8}", color));
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return Color.Transparent;
            }
        }
    }

    /// <summary>
    /// Returns values[1] as a size when values[0] reads as true, and 0 otherwise.
    /// </summary>
    public class BooleanToDoubleConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (values[0] == null || values[1] == null) return 0;

                // Boolean.Parse accepts "True" or "false" in any letter case but not "1" or "yes".
                // Those throw and give 0.
                bool isVisible = Boolean.Parse(values[0].ToString());
                double maxSize = Double.Parse(values[1].ToString());

                return isVisible ? maxSize : 0;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 0;
            }
        }
    }

    /// <summary>
    /// Gives a maximum entry length for a line-item discount. A bound number of 0, or a missing
    /// value, gives 7, and any other number gives 2.
    /// </summary>
    public class LineItemDiscountMaxLength : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (value == null) return 7;
                // For example, "0" gives 7, and "1" or "-3" gives 2. Text that is not an integer
                // throws, and the catch allows 10.
                int diff = Int32.Parse(value.ToString());
                return diff == 0 ? 7 : 2;

            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 10;
            }
        }
    }

    /// <summary>
    /// Names the prep printer command set. 0 gives ESC/POS and any other integer gives STAR.
    /// </summary>
    public class PrepPrinterTypeToTextConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (value == null) return "ESC/POS";

                int printerType = Int32.Parse(value.ToString());

                return printerType == 0 ? "ESC/POS" : "STAR";

            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                // Unparseable input falls back to ESC/POS, the same as null.
                return "ESC/POS";
            }
        }
    }

    /// <summary>
    /// Builds a Shapes Geometry from path markup text, which is a string of move, line, curve and
    /// close commands.
    /// </summary>
    public class StringToGeometryConverter: ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Null and parse failures draw the same built-in fallback path, so a bad value
                // shows that icon instead of nothing.
                if (value == null)
                {
                    // Using missing icon for now. This means problem with database Icon value, or some other error
                    string missingIcon = "M512.188,320V0h-512v320H66.75c1.75,5.594,4.313,10.969,7.828,16c-6.719,9.625-10.391,20.375-10.391,32" +
                        "  s3.672,22.375,10.391,32c-6.719,9.625-10.391,20.375-10.391,32c0,47.125,59.219,80,144,80s144-32.875,144-80 " +
                        " c0-11.625-3.656-22.375-10.375-32c0,0-0.031,0-0.031,0.031c6.719-9.625,10.406-20.406,10.406-32.031s-3.656-22.375-10.375-32 " +
                        " c0,0-0.031,0-0.031,0.031c3.5-5.031,6.094-10.406,7.844-16.031H512.188z M66.75,288H32.188V32h448v256H349.625 " +
                        " c-1.75-5.625-4.313-11-7.844-16.031c0,0.031,0.031,0.031,0.031,0.031h74.375c0-26.531,21.5-48,48-48V96c-26.5,0-48-21.469-48-48 " +
                        " H294.156c24.938,21.688,42.031,63.438,42.031,112c0,34.188-8.594,64.813-22.313,87.625C288.375,232.813,251.766,224,208.188,224 " +
                        " c-7.188,0-13.922,0.563-20.734,1c0.031,0,0.047,0,0.063,0c-7.156-18.969-11.328-41.125-11.328-65c0-48.563,17.125-90.313,42-112 " +
                        " h-122c0,26.531-21.5,48-48,48v128c20.25,0,37.5,12.563,44.547,30.313C79.906,263.844,70.75,275.125,66.75,288z M368.188,160 " +
                        " c0-13.25,10.75-24,24-24s24,10.75,24,24s-10.75,24-24,24S368.188,173.25,368.188,160z M331.063,260.25 " +
                        " c-0.469-0.438-0.75-0.938-1.25-1.375C330.313,259.313,330.594,259.813,331.063,260.25z M96.188,160c0-13.25,10.75-24,24-24 " +
                        " s24,10.75,24,24s-10.75,24-24,24S96.188,173.25,96.188,160z M208.188,480c-61.859,0-112-21.5-112-48c0-3.5,0.969-6.875,2.625-10.156 " +
                        " C124.391,438.125,162.313,448,208.188,448s83.813-9.875,109.375-26.156c1.656,3.281,2.625,6.656,2.625,10.156 " +
                        " C320.188,458.5,270.063,480,208.188,480z M208.188,416c-61.859,0-112-21.5-112-48c0-3.5,0.969-6.875,2.625-10.156 " +
                        " C124.391,374.125,162.313,384,208.188,384s83.813-9.875,109.375-26.156c1.656,3.281,2.625,6.656,2.625,10.156 " +
                        " C320.188,394.5,270.063,416,208.188,416z M208.188,352c-61.859,0-112-21.5-112-48s50.141-48,112-48c61.875,0,112,21.5,112,48 " +
                        " S270.063,352,208.188,352z";

                    return (Geometry)new PathGeometryConverter().ConvertFromInvariantString(missingIcon);
                }
                    

                // If parsing the value throws, the catch logs it and draws the fallback.
                return (Geometry)new PathGeometryConverter().ConvertFromInvariantString(value.ToString());
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                // Using missing icon for now. This means problem with database Icon value, or some other error
                string missingIcon = "M512.188,320V0h-512v320H66.75c1.75,5.594,4.313,10.969,7.828,16c-6.719,9.625-10.391,20.375-10.391,32" +
                    "  s3.672,22.375,10.391,32c-6.719,9.625-10.391,20.375-10.391,32c0,47.125,59.219,80,144,80s144-32.875,144-80 " +
                    " c0-11.625-3.656-22.375-10.375-32c0,0-0.031,0-0.031,0.031c6.719-9.625,10.406-20.406,10.406-32.031s-3.656-22.375-10.375-32 " +
                    " c0,0-0.031,0-0.031,0.031c3.5-5.031,6.094-10.406,7.844-16.031H512.188z M66.75,288H32.188V32h448v256H349.625 " +
                    " c-1.75-5.625-4.313-11-7.844-16.031c0,0.031,0.031,0.031,0.031,0.031h74.375c0-26.531,21.5-48,48-48V96c-26.5,0-48-21.469-48-48 " +
                    " H294.156c24.938,21.688,42.031,63.438,42.031,112c0,34.188-8.594,64.813-22.313,87.625C288.375,232.813,251.766,224,208.188,224 " +
                    " c-7.188,0-13.922,0.563-20.734,1c0.031,0,0.047,0,0.063,0c-7.156-18.969-11.328-41.125-11.328-65c0-48.563,17.125-90.313,42-112 " +
                    " h-122c0,26.531-21.5,48-48,48v128c20.25,0,37.5,12.563,44.547,30.313C79.906,263.844,70.75,275.125,66.75,288z M368.188,160 " +
                    " c0-13.25,10.75-24,24-24s24,10.75,24,24s-10.75,24-24,24S368.188,173.25,368.188,160z M331.063,260.25 " +
                    " c-0.469-0.438-0.75-0.938-1.25-1.375C330.313,259.313,330.594,259.813,331.063,260.25z M96.188,160c0-13.25,10.75-24,24-24 " +
                    " s24,10.75,24,24s-10.75,24-24,24S96.188,173.25,96.188,160z M208.188,480c-61.859,0-112-21.5-112-48c0-3.5,0.969-6.875,2.625-10.156 " +
                    " C124.391,438.125,162.313,448,208.188,448s83.813-9.875,109.375-26.156c1.656,3.281,2.625,6.656,2.625,10.156 " +
                    " C320.188,458.5,270.063,480,208.188,480z M208.188,416c-61.859,0-112-21.5-112-48c0-3.5,0.969-6.875,2.625-10.156 " +
                    " C124.391,374.125,162.313,384,208.188,384s83.813-9.875,109.375-26.156c1.656,3.281,2.625,6.656,2.625,10.156 " +
                    " C320.188,394.5,270.063,416,208.188,416z M208.188,352c-61.859,0-112-21.5-112-48s50.141-48,112-48c61.875,0,112,21.5,112,48 " +
                    " S270.063,352,208.188,352z";

                // This fallback string is the same as the one used for null, so a change to one
                // belongs in both.
                return (Geometry)new PathGeometryConverter().ConvertFromInvariantString(missingIcon);
            }
        }
    }

    /// <summary>
    /// True when the bound image type is one of the two vector kinds.
    /// </summary>
    public class ButtonTypeIsVectorImageConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Vector images cover both the form with text and the one without. On failure the
                // result is a string, not a bool.
                return (int)value == (int)Enums.ButtonImageType.VectorImageAndText | (int)value == (int)Enums.ButtonImageType.VectorImageNoText;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "a";
            }
        }
    }
    /// <summary>
    /// True when the bound image type is one of the two bitmap kinds. A failed cast returns the
    /// string "a".
    /// </summary>
    public class ButtonTypeIsBitmapImageConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Bitmap images cover both the form with text and the one without.
                return (int)value == (int)Enums.ButtonImageType.BitmapImageAndText | (int)value == (int)Enums.ButtonImageType.BitmapImageNoText;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "a";
            }
        }
    }

    /// <summary>
    /// True when the bound image type is one of the two built-in kinds. A failed cast returns the
    /// string "a".
    /// </summary>
    public class ButtonTypeIsBuiltInImageConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Built-in images cover both the form with text and the one without.
                return (int)value == (int)Enums.ButtonImageType.BuiltInImageAndText | (int)value == (int)Enums.ButtonImageType.BuiltInImageNoText;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return "a";
            }
        }
    }

    /// <summary>
    /// Each carriage return (char 13) becomes two platform newlines.
    /// </summary>
    public class AddCarriageReturnsConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                var char13 = (char)13;

                // For example, "A\rB" becomes A, an empty line, then B. A carriage return that is
                // already followed by a line feed keeps that line feed after the inserted pair,
                // which gives three line breaks.
                return value.ToString().Replace(char13.ToString(), Environment.NewLine + Environment.NewLine);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                // A null value throws on ToString and is handed back as null.
                return value;
            }
        }
    }

    public class IsPhoneConverter : ValueConverterBase
    {

        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Ignores the bound value and checks the device idiom each time the binding
                // converts.
                return Device.Idiom == TargetIdiom.Phone;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return true;
            }
        }
    }

    /// <summary>
    /// The inverse of IsPhoneConverter: true on every idiom other than Phone.
    /// </summary>
    public class IsPhoneConverterNOT : ValueConverterBase
    {

        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                return Device.Idiom != TargetIdiom.Phone;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                // Like IsPhoneConverter, this returns true on failure, so both converters can
                // report true together.
                return true;
            }
        }
    }

    /// <summary>
    /// Chooses a font size by idiom. values[0] holds the size name for phones and values[1] the
    /// name for every other idiom, and the name becomes a point size for Label.
    /// </summary>
    public class FontSizeIdiomConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            //FontSize: 0 = Default, 1= Micro, 2 = Small, 3 = Medium, 4 = Large

            try
            {
                if (Device.Idiom == TargetIdiom.Phone)
                    return Device.GetNamedSize(FontSizeFromString(values[0].ToString()), typeof(Label));
                else
                    return Device.GetNamedSize(FontSizeFromString(values[1].ToString()), typeof(Label));
            }
            catch (Exception ex)
            {
                // A null entry throws on ToString before any lookup, and the catch returns the
                // Large size.
                Crashes.TrackError(ex);
                return Device.GetNamedSize(NamedSize.Large, typeof(Label));
            }
        }

        /// <summary>
        /// Names match without regard to case through ToLower. An unknown name falls back to Small,
        /// not Default, so "LARGE" gives Large while "0" or "huge" gives Small.
        /// </summary>
        private NamedSize FontSizeFromString(string size)
        {

            switch (size.ToLower())
            {
                case "default":
                    return NamedSize.Default;
                case "micro":
                    return NamedSize.Micro;
                case "small":
                    return NamedSize.Small;
                case "medium":
                    return NamedSize.Medium;
                case "large":
                    return NamedSize.Large;
                case "body":
                    return NamedSize.Body;
                case "subtitle":
                    return NamedSize.Subtitle;
                case "title":
                    return NamedSize.Title;
                case "caption":
                    return NamedSize.Caption;
                default:
                    return NamedSize.Small;
            }
        }
    }

    /// <summary>
    /// Picks a uniform margin by idiom: values[0] on phones and values[1] on other idioms.
    /// </summary>
    public class MarginIdiomConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (Device.Idiom == TargetIdiom.Phone)
                    return new Thickness(Double.Parse(values[0].ToString()));
                else
                    return new Thickness(Double.Parse(values[1].ToString()));
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return Device.GetNamedSize(NamedSize.Large, typeof(Label));
            }
        }
    }

    /// <summary>
    /// Enables the phone number pad only when values[0] is true and values[1] is zero or less.
    /// </summary>
    public class PhoneNumberPadEnabledMultiConverter : MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Convert.ToBoolean and Convert.ToInt32 turn null into false and 0, so a null
                // values[0] disables the pad and a null values[1] counts as zero. For example,
                // true and 0 give true, and true and 2 give false.
                if (System.Convert.ToBoolean(values[0]) && !(System.Convert.ToInt32(values[1]) > 0))
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                // Text that is neither a boolean nor a number throws, and the catch enables the
                // pad without calling TrackError.
                return true;
            }

        }
    }

    /// <summary>
    /// Only the exact, case-sensitive text "ERROR" spans 3 rows, and any other text spans 1.
    /// </summary>
    public class CreditCardResultsErrorRowSpanConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (value.ToString() == "ERROR")
                    return 3;
                else
                    return 1;

            }
            catch (Exception ex)
            {
                // A null value throws on ToString and is treated like an error, spanning 3 rows.
                return 3;
            }
        }
    }

    /// <summary>
    /// Shows the transaction amount when the result code is SUCCESS or APPROVED, and also when no
    /// code is bound.
    /// </summary>
    public class CreditCardTransactionAmountVisibleConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                if (value == null)
                    return true;
                return (int)value == (int)TmsTransactionResult.ResultCode.SUCCESS | (int)value == (int)TmsTransactionResult.ResultCode.APPROVED;
            }
            catch (Exception ex)
            {
                // A value that cannot be unboxed as int also shows the amount, and nothing is
                // logged.
                return true;
            }
        }
    }

    /// <summary>
    /// Returns one of two color strings depending on whether values[1] and values[2] have the same
    /// text. values[0] only takes part in the null check.
    /// </summary>
    public class SignatureSlipButtonMultiConverter: MultiValueConverterBase
    {
        public override object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Exactly five entries are needed. Any other count, or a null array, gives
                // Transparent.
                if (values != null && values.Length == 5)
                {
                    // Every entry must be non-null and have non-null text, otherwise the result is
                    // Transparent.
                    if (values.Select(x => x?.ToString()).All(x => x != null))
                    {
                        // A match returns the text of values[3] and a mismatch the text of
                        // values[4], both as strings that are not parsed.
                        if (values[1].ToString() != null && values[1].ToString() == values[2].ToString())
                            return values[3].ToString();
                        else
                            return values[4].ToString();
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

    public class EmptyStringToDoubleConverter : ValueConverterBase
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // Turns an empty string into "0" and passes any other text through unchanged, so
                // "" gives "0" and "12.5" stays "12.5". A null value throws on ToString, and the
                // catch returns 0.
                return value.ToString() == "" ? "0" : value.ToString();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return 0;
            }
        }
    }
}
