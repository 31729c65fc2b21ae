/*
 * A Xamarin.Forms content view whose content is declared in XAML and compiled at build time.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsPleaseWaitView_Phone: ContentView
    {
        public CreditCardsPleaseWaitView_Phone()
        {
            // Builds the XAML-declared children, which do not exist until this call runs.
            InitializeComponent ();
        }
    }
}
