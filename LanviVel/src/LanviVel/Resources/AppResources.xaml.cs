using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Resources
{
    /// <summary>
    /// The application-wide resources of the pages; the App merges one into Application.Resources.
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class AppResources : ResourceDictionary
    {
        public AppResources()
        {
            InitializeComponent();
        }
    }
}
