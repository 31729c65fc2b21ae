/*
 * Code-behind for a compiled XAML view whose content comes entirely from its markup.
 */
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class VoidOrderErrorPage : ContentView
    {
        public VoidOrderErrorPage()
        {
            // Builds the elements from the markup; without this call the view shows nothing.
            InitializeComponent();
        }
    }
}
