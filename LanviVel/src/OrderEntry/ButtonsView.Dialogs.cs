/*
 * Supplies the cancel-order popup's header and content views as DataTemplate factories.
 */
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry
{
    public partial class ButtonsView : ContentView
    {
        private object CreateCancelOrderHeader() => OrderDialogTemplates.CancelOrderHeader();

        private object CreateCancelOrderContent() => OrderDialogTemplates.CancelOrderContent();
    }
}
