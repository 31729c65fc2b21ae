// Stand-in for Syncfusion.SfAutoComplete.XForms.AutoCompleteMode (Syncfusion.SfAutoComplete.XForms, not served here).

namespace Syncfusion.SfAutoComplete.XForms
{
    public enum AutoCompleteMode
    {
        Suggest,
        Append,
        SuggestAppend
    }
}
