// Stand-in for Syncfusion.XForms.PopupLayout.BlurIntensity (Syncfusion.SfPopupLayout.XForms, not served here).

namespace Syncfusion.XForms.PopupLayout
{
    public enum BlurIntensity
    {
        ExtraLight,
        Light,
        Dark,
        ExtraDark,
        Custom
    }
}
