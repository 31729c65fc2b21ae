// Stand-in for the enums of Syncfusion.XForms.PopupLayout (Syncfusion.SfPopupLayout.XForms, not served here).
namespace Syncfusion.XForms.PopupLayout
{
    public enum AppearanceMode
    {
        OneButton,
        TwoButton
    }

    public enum OverlayMode
    {
        Transparent,
        Blur
    }

    public enum BlurIntensity
    {
        ExtraLight,
        Light,
        Dark,
        ExtraDark,
        Custom
    }
}
