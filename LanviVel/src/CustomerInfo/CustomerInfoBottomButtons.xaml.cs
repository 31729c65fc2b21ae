/*
 * Code-behind for a Xamarin.Forms view whose XAML is compiled at build time.
 */
using Syncfusion.XForms.ComboBox;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class CustomerInfoBottomButtons : ContentView
{
    public CustomerInfoBottomButtons()
    {
        // Builds the XAML-declared children; named elements are null before this runs.
        InitializeComponent();
    }
}
