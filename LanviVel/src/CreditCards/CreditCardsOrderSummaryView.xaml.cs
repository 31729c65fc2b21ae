using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    /// <summary>
    /// Summary of the order being charged, with the tip choice and the tip dollar amount.
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsOrderSummaryView : ContentView
    {
        public CreditCardsOrderSummaryView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// A double tap on the summary switches the debug mode through the bound DebugModeCommand;
        /// the tap itself is only reported as a user action.
        /// </summary>
        private void DebugModeCommand_Clicked(object sender, EventArgs e)
        {
            Microsoft.AppCenter.Analytics.Analytics.TrackEvent("DebugModeDoubleTap");
        }

        /// <summary>
        /// A new tip choice drops the dollar amount typed for the previous one, so the amount
        /// charged follows the chosen tip until another amount is typed.
        /// </summary>
        private void OnTipGratuityIndex_SelectionChanged(object sender, Syncfusion.XForms.Buttons.SelectionChangedEventArgs e)
        {
            try
            {
                if (e.NewValue != e.OldValue)
                {
                    NumericTipDollarAmount.Value = null;
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
