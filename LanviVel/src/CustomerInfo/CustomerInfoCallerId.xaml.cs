/*
 * Code-behind for a compiled XAML view whose layout comes from markup, which the constructor
 * loads.
 */
using Xamarin.Forms;
using Xamarin.Forms.Internals;
using Xamarin.Forms.Xaml;
using LormeTia;
using NormeVia.ViewModels.CustomerInfo;
using Syncfusion.XForms.Buttons;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoCallerId : ContentView
    {
        public CustomerInfoCallerId()
        {
            // Builds the elements declared in the markup; without this call the view stays empty.
            InitializeComponent();
        }
    }
}
