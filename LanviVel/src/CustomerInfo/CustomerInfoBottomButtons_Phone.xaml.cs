/*
 * Code-behind for a content view laid out in compiled XAML; its constructor only builds that
 * markup.
 */
using Syncfusion.XForms.ComboBox;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia.ViewModels.CustomerInfo;
using Xamarin.CommunityToolkit.UI.Views;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoBottomButtons_Phone : ContentView
    {
        public CustomerInfoBottomButtons_Phone()
        {
            // Creates the controls declared in XAML; named elements stay null until this runs.
            InitializeComponent();
        }


    }
}
