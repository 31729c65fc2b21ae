using LanviVel.Controls;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class GuestCheckView : ContentView
    {
        public GuestCheckView()
        {
            // Loads both templates; CombineStringsConverter must resolve from application-level
            // resources.
            InitializeComponent();
        }
    }
}
