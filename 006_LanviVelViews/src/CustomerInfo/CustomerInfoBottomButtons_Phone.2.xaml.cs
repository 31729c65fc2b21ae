using NormeVia.ViewModels.CustomerInfo;
using Xamarin.CommunityToolkit.UI.Views;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoBottomButtons_Phone : ContentView
    {
        /// <summary>
        /// Sets no BindingContext; the XAML compiles bindings against CustomerInfoViewModel, so the
        /// parent must supply one.
        /// </summary>
        public CustomerInfoBottomButtons_Phone()
        {
            // Builds the ten buttons; each sends its CommandParameter string to MainButtonCommand.
            InitializeComponent();
        }
    }
}
