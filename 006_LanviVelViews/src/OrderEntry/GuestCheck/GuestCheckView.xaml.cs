using CommunityToolkit.Mvvm.Messaging;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class GuestCheckView : ContentView
    {
        /// <summary>
        /// Code-behind holds no logic; layout and bindings are declared in the XAML.
        /// </summary>
        public GuestCheckView()
        {
            // Builds the XAML-declared elements; named elements are null before this runs.
            InitializeComponent();
        }
    }
}
