// Stand-in for Syncfusion.XForms.PopupLayout.OverlayMode (Syncfusion.SfPopupLayout.XForms, not served here).

namespace Syncfusion.XForms.PopupLayout
{
    public enum OverlayMode
    {
        Transparent,
        Blur
    }
}
