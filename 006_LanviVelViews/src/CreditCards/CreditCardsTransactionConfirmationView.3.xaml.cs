using NormeVia.ViewModels.CreditCards;
using CommunityToolkit.Mvvm.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsTransactionConfirmationView : ContentView
    {
        /// <summary>
        /// The view takes the CreditCardsViewModel from the shared Ioc container, so it binds to
        /// the same state as the page whenever that service is registered as a singleton.
        /// </summary>
        public CreditCardsTransactionConfirmationView()
        {
            InitializeComponent();
            BindingContext = Ioc.Default.GetRequiredService<CreditCardsViewModel>();
        }
    }
}
