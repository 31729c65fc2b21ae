// Stand-in for ZXing.Net.Mobile.Forms.ZXingDefaultOverlay (the scanner's overlay, not served here):
// shows its top and bottom texts.
using Xamarin.Forms;

namespace ZXing.Net.Mobile.Forms
{
    /// <summary>
    /// Only the two texts are shown; ZXing's overlay also draws a scan line and can show a flash
    /// button.
    /// </summary>
    public class ZXingDefaultOverlay : StackLayout
    {
        private readonly Label _top = new Label();
        private readonly Label _bottom = new Label();

        public static readonly BindableProperty TopTextProperty =
            BindableProperty.Create(nameof(TopText), typeof(string), typeof(ZXingDefaultOverlay), null,
                propertyChanged: (b, o, n) => ((ZXingDefaultOverlay)b)._top.Text = (string)n);
        public static readonly BindableProperty BottomTextProperty =
            BindableProperty.Create(nameof(BottomText), typeof(string), typeof(ZXingDefaultOverlay), null,
                propertyChanged: (b, o, n) => ((ZXingDefaultOverlay)b)._bottom.Text = (string)n);

        public ZXingDefaultOverlay()
        {
            InputTransparent = true;
            Children.Add(_top);
            Children.Add(_bottom);
        }

        public string TopText { get => (string)GetValue(TopTextProperty); set => SetValue(TopTextProperty, value); }
        public string BottomText { get => (string)GetValue(BottomTextProperty); set => SetValue(BottomTextProperty, value); }
    }
}
