// Stand-in for Syncfusion.XForms.Buttons.SelectionIndicatorSettings (Syncfusion.Buttons.XForms, not served here).
using Xamarin.Forms;

namespace Syncfusion.XForms.Buttons
{
    /// <summary>
    /// Never read here, so no indicator is drawn.
    /// </summary>
    public class SelectionIndicatorSettings : BindableObject
    {
        public Color Color { get; set; }
        public SelectionIndicatorPosition Position { get; set; }
        public double Opacity { get; set; } = 1;
        public LayoutOptions HorizontalOptions { get; set; }
        public double CornerRadius { get; set; }
        public double StrokeThickness { get; set; }
    }
}
