/*
 * A Xamarin.Forms content view whose controls are declared in its compiled XAML.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class VoidOrderPage_Phone : ContentView
    {

        public VoidOrderPage_Phone()
        {
            // Creates the XAML-declared controls; this must run before they are accessed.
            InitializeComponent();

        }
    }
}
