using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    /// <summary>
    /// The manager buttons of the phone's credit card transactions page (void, refund, add
    /// gratuity, ...); they bind to the page's CreditCardsViewModel.
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsTransactionButtonsView_Phone : ContentView
    {
        public CreditCardsTransactionButtonsView_Phone()
        {
            InitializeComponent();
        }
    }
}
