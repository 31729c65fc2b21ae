using LanviVel.ViewModels;
using LanviVel.ViewModels.OrderEntry.GuestCheck;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    /// <summary>
    /// Represents the GuestCheck OrderTotals.
    /// </summary>
    /// <seealso cref="Xamarin.Forms.ContentView" />
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrderTotalsView : ContentView
    {
        /// <summary>
        /// Binds the data context.
        /// </summary>
        /// <param name="openCloseCheckViewModel">The openClose check view model.</param>
        public void BindDataContext(OpenCloseCheckViewModel openCloseCheckViewModel)
        {
            // Only the first bound view model is kept; later calls leave an existing context
            // untouched, even when a different check view model is passed. The argument must not
            // be null while the context is empty.
            if (BindingContext == null)
                BindingContext = openCloseCheckViewModel.OrderTotalsVM;
        }

        public OrderTotalsView()
        {
            // Loads the compiled XAML layout; must run before the view's named elements are used.
            InitializeComponent();
        }
    }
}
