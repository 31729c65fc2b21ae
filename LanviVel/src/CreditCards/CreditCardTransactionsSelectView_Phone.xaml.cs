/*
 * Xamarin.Forms content view compiled from XAML, whose constructor only builds the layout declared
 * in its markup.
 */
using NormeVia.ViewModels.CreditCards;
using NormeVia.ViewModels;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardTransactionsSelectView_Phone : ContentView
    {
        public CreditCardTransactionsSelectView_Phone()
        {
            // Creates the XAML-declared controls; named elements stay null until this call runs.
            InitializeComponent();
        }
    }
}
