/*
 * Private factories that return the submit and cancel confirmation popup headers and contents from
 * OrderDialogTemplates, built anew on each call and bound to the inherited context.
 */
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    public partial class GuestCheckView : ContentView
    {
        private object CreateSubmitConfirmationHeader() => OrderDialogTemplates.SubmitConfirmationHeader();

        private object CreateSubmitConfirmationContent() => OrderDialogTemplates.SubmitConfirmationContent();

        private object CreateCancelOrderHeader() => OrderDialogTemplates.CancelOrderHeader();

        private object CreateCancelOrderContent() => OrderDialogTemplates.CancelOrderContent();
    }
}
