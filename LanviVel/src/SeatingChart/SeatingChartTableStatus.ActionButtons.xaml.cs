/*
 * Builds the table status view's start-new and close buttons, each binding its command and text by
 * property name to whatever binding context the button inherits.
 */
using Xamarin.Forms;
using NormeVia;
namespace LanviVel.Views.SeatingChart {
    public partial class SeatingChartTableStatus : ContentView {
        Button CreateStartNewButton() {
            var button = new Button();
            button.SetBinding(Button.CommandProperty, nameof(SeatingChartXamarinViewModel.MainButtonCommand));
            button.SetBinding(Button.TextProperty, nameof(SeatingChartXamarinViewModel.TT_STARTNEW));
            return button;
        }

        Button CreateCloseButton() {
            var button = new Button();
            // Uses the same MainButtonCommand as the start-new button, so only the bound label
            // differs between the two.
            button.SetBinding(Button.CommandProperty, nameof(SeatingChartXamarinViewModel.MainButtonCommand));
            button.SetBinding(Button.TextProperty, nameof(SeatingChartXamarinViewModel.TT_CLOSE));
            return button;
        }
    }
}
