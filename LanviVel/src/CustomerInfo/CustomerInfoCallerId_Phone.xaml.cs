/*
 * Code-behind for a compiled XAML content view; its constructor only builds the markup's elements.
 */
using NormeVia;
using NormeVia.ViewModels.CustomerInfo;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoCallerId_Phone : ContentView
    {
        public CustomerInfoCallerId_Phone()
        {
            // Without this call, none of the XAML-declared children or named fields would exist.
            InitializeComponent();
        }
    }
}
