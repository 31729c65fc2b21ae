/*
 * Adds one private ContentView field to this partial Xamarin.Forms ContentView class.
 */
using NormeVia.ViewModels.CustomerInfo;
using Xamarin.Forms;

namespace LanviVel.Views.CustomerInfo
{
    public partial class CustomerInfoBottomButtons_Phone : ContentView
    {
        private ContentView customerInfoBottomButtons;
    }
}
