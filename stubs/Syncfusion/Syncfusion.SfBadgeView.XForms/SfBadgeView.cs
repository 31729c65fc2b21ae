// Stand-in for Syncfusion.XForms.BadgeView.SfBadgeView (Syncfusion.SfBadgeView.XForms, not served
// here): shows its Content; the badge text is kept for the caller.
using Xamarin.Forms;

namespace Syncfusion.XForms.BadgeView
{
    public class SfBadgeView : ContentView
    {
        public static readonly BindableProperty BadgeTextProperty =
            BindableProperty.Create(nameof(BadgeText), typeof(string), typeof(SfBadgeView), null);

        public string BadgeText { get => (string)GetValue(BadgeTextProperty); set => SetValue(BadgeTextProperty, value); }
    }
}
