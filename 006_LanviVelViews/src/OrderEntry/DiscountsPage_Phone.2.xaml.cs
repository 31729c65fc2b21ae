using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using FontAwesome;
using Syncfusion.SfAutoComplete.XForms;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    /// <summary>
    /// Page to display discounts page
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class DiscountsPage_Phone : ContentPage
    {
        /// <summary>
        /// Has no code-behind logic; all state and commands come from the OrderEntryViewModel bound
        /// in the XAML.
        /// </summary>
        public DiscountsPage_Phone()
        {
            // Must run first so x:Reference to discountsView resolves in bindings.
            InitializeComponent();
        }
    }
}
