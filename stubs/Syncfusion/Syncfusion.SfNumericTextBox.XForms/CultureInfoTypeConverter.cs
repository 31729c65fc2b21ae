// Part of the stand-in for Syncfusion.SfNumericTextBox.XForms (not served here): reads SfNumericTextBox.Culture from XAML.
using System.Globalization;

namespace Syncfusion.SfNumericTextBox.XForms
{
    /// <summary>Reads a culture name such as "en-US" from XAML.</summary>
    public class CultureInfoTypeConverter : Xamarin.Forms.TypeConverter
    {
        public override object ConvertFromInvariantString(string value) => new CultureInfo(value);
    }
}
