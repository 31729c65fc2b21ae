using NormeVia;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    public partial class OrdersListPage_Phone : ContentPage
    {
    }
}
