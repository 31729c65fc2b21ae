using Xamarin.Forms;

namespace LanviVel.Controls.CustomerInfoControl
{
    /// <summary>
    /// The popup of the customer fields page that shows the customer's effective tax rate (tax
    /// exempt or the taxes that apply); the page keeps one to show when asked.
    /// </summary>
    public class EffectiveTaxRatePopup : ContentView
    {
    }
}
