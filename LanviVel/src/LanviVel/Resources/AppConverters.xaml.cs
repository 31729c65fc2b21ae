using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Resources
{
    /// <summary>
    /// The application-wide converters of the pages; the App merges one into Application.Resources.
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class AppConverters : ResourceDictionary
    {
        public AppConverters()
        {
            InitializeComponent();
        }
    }
}
