// Stand-in for Syncfusion.XForms.PopupLayout.PopupStyle (Syncfusion.SfPopupLayout.XForms, not served here):
// the colours and sizes that callers give a popup.
using Xamarin.Forms;

namespace Syncfusion.XForms.PopupLayout
{
    public class PopupStyle : BindableObject
    {
        public Color AcceptButtonBackgroundColor { get; set; }
        public Color AcceptButtonTextColor { get; set; }
        public Color DeclineButtonBackgroundColor { get; set; }
        public Color DeclineButtonTextColor { get; set; }
        public Color HeaderBackgroundColor { get; set; }
        public Color HeaderTextColor { get; set; }
        public double HeaderFontSize { get; set; }
        public BlurIntensity BlurIntensity { get; set; }
    }
}
