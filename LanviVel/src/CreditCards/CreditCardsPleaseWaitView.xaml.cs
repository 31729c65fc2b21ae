/*
 * Backs a XAML-defined content view whose markup is compiled at build time; it adds no behaviour.
 */
using NormeVia.ViewModels.CreditCards;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsPleaseWaitView : ContentView
    {
        public CreditCardsPleaseWaitView()
        {
            // Builds the controls declared in the paired XAML; without it the view stays empty.
            InitializeComponent();
        }
    }
}
