using NormeVia;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Login
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SettingsEditor : ContentPage
    {
        public SettingsEditor()
        {
            // Builds the page from its compiled XAML; named controls stay null before this.
            InitializeComponent();
        }
    }
}
