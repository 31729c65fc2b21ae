/*
 * Code-behind for a content view whose layout comes from compiled XAML.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

using LormeTia;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListButtonsView : ContentView
    {
        public OrdersListButtonsView()
        {
            // Builds the XAML-declared children; named elements stay null until this runs.
            InitializeComponent();
        }
    }
}
