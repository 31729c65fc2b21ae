using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    public partial class OrderTotalsView : ContentView
    {
    }
}
