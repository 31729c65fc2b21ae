// Stand-in for Syncfusion.XForms.TextInputLayout.ContainerType (Syncfusion.Core.XForms, not served here).
namespace Syncfusion.XForms.TextInputLayout
{
    public enum ContainerType
    {
        Filled,
        Outlined,
        None
    }
}
