using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsResponseView_Phone : ContentView
    {
        /// <summary>
        /// Layout and bindings live in the paired XAML, compiled ahead of time.
        /// </summary>
        public CreditCardsResponseView_Phone()
        {
            // Must run first; named XAML elements are null until it completes.
            InitializeComponent();
        }
    }
}
