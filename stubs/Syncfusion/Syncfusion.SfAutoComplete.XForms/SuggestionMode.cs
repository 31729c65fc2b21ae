// Stand-in for Syncfusion.SfAutoComplete.XForms.SuggestionMode (Syncfusion.SfAutoComplete.XForms, not served here).

namespace Syncfusion.SfAutoComplete.XForms
{
    public enum SuggestionMode
    {
        StartsWith,
        Contains
    }
}
