using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Syncfusion.SfNumericUpDown.XForms;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    /// <summary>
    /// This is the view OrderItemPage
    /// This page is nothing more than a form.  All business logic is in the viewmodels.
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrderItemView : ContentPage
    {
        /// <summary>
        /// Constructor of OrderItemView
        /// </summary>
        public OrderItemView()
        {
            // Errors here are reported to crash tracking and not rethrown, so the page can still
            // be created with no binding context if the view model is not registered or the layout
            // fails.
            try
            {

                // call required function by Visual Studio
                InitializeComponent();

                // set the binding context for the view
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (System.Exception ex)
            {

                Crashes.TrackError(ex);
            }

        }


        /// <summary>
        /// Xamarin event triggered when the quantity number has changed.
        /// This could be by manual field entry or by the buttons.
        /// </summary>
        private void QtyUpDown_ValueChanged(object sender, ValueEventArgs e)
        {
            // The line and its modifiers are priced at the new quantity and the totals follow.
            vm()?.UpdateQuantity();
        }


        /// <summary>
        /// Shortcut to the view model instead bindingcontext
        /// </summary>
        public OrderEntryViewModel vm()
        {
            try
            {
                // The cast throws if BindingContext holds another type; a null BindingContext is
                // returned as null.
                return ((OrderEntryViewModel)BindingContext);
            }
            catch (System.Exception ex)
            {

                Crashes.TrackError(ex);
                // Callers get null after a failed cast, so they must check the result before using
                // it.
                return null!;
            }
        }
    }
}
