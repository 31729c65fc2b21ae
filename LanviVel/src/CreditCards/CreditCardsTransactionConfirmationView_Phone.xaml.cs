/*
 * Loads this view's XAML at runtime, then binds the named elements to their fields.
 */
using Syncfusion.SfNumericTextBox.XForms;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    public partial class CreditCardsTransactionConfirmationView_Phone : ContentView
    {
        private void __InitComponentRuntime()
        {
            // Loading must come first, because the lookups below search the names that this load
            // registers.
            global::Xamarin.Forms.Xaml.Extensions.LoadFromXaml(this, typeof(CreditCardsTransactionConfirmationView_Phone));
            // Each string must match an x:Name in the XAML, or its field stays null.
            creditCardsTransactionConfirmationView = this.FindByName<ContentView>("creditCardsTransactionConfirmationView");
            grdIDEntryConfirmation = this.FindByName<Grid>("grdIDEntryConfirmation");
            txtPhone = this.FindByName<SfNumericTextBox>("txtPhone");
            grdBatchSummary = this.FindByName<Grid>("grdBatchSummary");
            bdSignatureSlipTypeButtons = this.FindByName<Frame>("bdSignatureSlipTypeButtons");
        }
    }
}
