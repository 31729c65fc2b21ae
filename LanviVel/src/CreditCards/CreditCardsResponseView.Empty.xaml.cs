using Xamarin.Forms;

namespace LanviVel.Views.CreditCards
{
    public partial class CreditCardsResponseView : ContentView
    {
    }
}
