/*
 * Code-behind for a view whose layout comes entirely from compiled XAML, with no logic of its own.
 */
using NormeVia.ViewModels.CreditCards;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsTransactionButtonsView : ContentView
    {
        public CreditCardsTransactionButtonsView()
        {
            // Builds the controls declared in the XAML; without this call the view stays empty.
            InitializeComponent();
        }
    }
}
