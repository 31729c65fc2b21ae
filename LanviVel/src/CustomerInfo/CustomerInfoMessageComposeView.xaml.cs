using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoMessageComposeView : ContentView
    {
        /// <summary>
        /// Takes the customer page's CustomerInfoViewModel as BindingContext.
        /// </summary>
        public CustomerInfoMessageComposeView()
        {
            InitializeComponent();
        }
    }
}
