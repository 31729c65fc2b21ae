// Stand-in for Syncfusion.XForms.Buttons.ButtonRippleBehavior (Syncfusion.Buttons.XForms, not served
// here): the ripple a button shows on a touch; there is nothing to draw here.
using Xamarin.Forms;

namespace Syncfusion.XForms.Buttons
{
    public class ButtonRippleBehavior : Behavior<SfButton>
    {
    }
}
