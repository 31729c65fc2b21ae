// Stand-in for Xamarin.CommunityToolkit.Effects.TouchEffect (not served here): the touch settings that
// XAML gives a view. Touches reach the views themselves here, so the settings are only kept.
using Xamarin.Forms;

namespace Xamarin.CommunityToolkit.Effects
{
    public static class TouchEffect
    {
        public static readonly BindableProperty CaptureProperty =
            BindableProperty.CreateAttached("Capture", typeof(bool), typeof(TouchEffect), false);

        public static readonly BindableProperty AutoCancelProperty =
            BindableProperty.CreateAttached("AutoCancel", typeof(bool), typeof(TouchEffect), false);

        public static bool GetCapture(BindableObject view) => (bool)view.GetValue(CaptureProperty);

        public static void SetCapture(BindableObject view, bool value) => view.SetValue(CaptureProperty, value);

        public static bool GetAutoCancel(BindableObject view) => (bool)view.GetValue(AutoCancelProperty);

        public static void SetAutoCancel(BindableObject view, bool value) => view.SetValue(AutoCancelProperty, value);
    }
}
