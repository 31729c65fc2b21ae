using LormeTia;
using NormeVia;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SeatingChartView : ContentPage
    {

        /// <summary>
        /// Hard cast: throws if BindingContext is another type, and returns null before it is set.
        /// </summary>
        private SeatingChartXamarinViewModel _viewModel => (SeatingChartXamarinViewModel)BindingContext;

        public SeatingChartView()
        {
            // Builds the XAML tree; named elements stay null until this runs.
            InitializeComponent();
        }
    }
}
