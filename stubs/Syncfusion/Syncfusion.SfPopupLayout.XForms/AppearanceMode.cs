// Stand-in for Syncfusion.XForms.PopupLayout.AppearanceMode (Syncfusion.SfPopupLayout.XForms, not served here).

namespace Syncfusion.XForms.PopupLayout
{
    public enum AppearanceMode
    {
        OneButton,
        TwoButton
    }
}
