using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    /// <summary>
    /// OrdersList Page
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListPage : ContentPage
    {
        #region Init
        /// <summary>
        /// Initializes a new instance of the <see cref="OrdersListPage"/> class.
        /// </summary>
        public OrdersListPage()
        {
            // Loads the compiled XAML; named overlays such as VoidOrder and PrintOrder stay null
            // until this runs.
            this.InitializeComponent();
        }
        #endregion
    }
}
