/*
 * Content view whose code-behind only loads its compiled XAML markup on construction.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class VoidOrderErrorPage_Phone : ContentView
    {
        public VoidOrderErrorPage_Phone()
        {
            // Builds the XAML-declared children; named elements stay null until this runs.
            InitializeComponent();
        }
    }
}
