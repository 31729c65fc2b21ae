/*
 * Declares a content view whose constructor only loads its compiled XAML layout.
 */
using NormeVia;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PrintOrderView_Phone : ContentView
    {
        public PrintOrderView_Phone()
        {
            // Builds the XAML-declared elements; any named element fields stay null until this
            // runs.
            InitializeComponent();

        }
    }
}
