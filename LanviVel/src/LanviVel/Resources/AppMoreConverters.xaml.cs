using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Resources
{
    /// <summary>
    /// The application-wide converters of AppMoreConverters.Converters.cs; the App merges one into Application.Resources.
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class AppMoreConverters : ResourceDictionary
    {
        public AppMoreConverters()
        {
            InitializeComponent();
        }
    }
}
