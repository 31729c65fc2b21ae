using CommunityToolkit.Mvvm.Input;
using Syncfusion.XForms.PopupLayout;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia.ViewModels.OrderEntry;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class GuestCheckView : ContentView
    {
        public GuestCheckView()
        {
            // Builds the XAML-defined controls; named elements are null until this call returns.
            InitializeComponent();
        }
    }
}
