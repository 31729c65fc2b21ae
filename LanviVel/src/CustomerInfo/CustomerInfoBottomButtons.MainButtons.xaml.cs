/*
 * Builds the customer info bottom bar's main button panel as a four-column grid of buttons. Each
 * button binds through the inherited binding context to one shared command, its own text path and
 * a theme background colour.
 */
using NormeVia.ViewModels.CustomerInfo;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    public partial class CustomerInfoBottomButtons : ContentView
    {
        /// <summary>
        /// Array order sets each button's grid slot, so eight entries fill two rows of four.
        /// </summary>
        private static readonly string[] MainButtonTextPaths =
        {
            "TT_CHANGE",
            "TT_SUMMARY",
            "TT_ORDERS",
            "TT_LOYALTY",
            "TT_ACCOUNT",
            "TT_ROUTE",
            "TT_MAP",
            "TT_EMAIL"
        };

        private View CreateMainButtons()
        {
            var grid = new Grid();
            for (int column = 0; column < 4; column++)
            {
                grid.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Star });
            }

            for (int i = 0; i < MainButtonTextPaths.Length; i++)
            {
                var button = new Button();
                button.SetBinding(Button.CommandProperty, "MainButtonCommand");
                button.SetBinding(Button.TextProperty, MainButtonTextPaths[i]);
                button.SetBinding(VisualElement.BackgroundColorProperty, "Dataservice.AppTheme.AppThemeDark");
                // Index 5 goes to column 1 (5 % 4) and row 1 (5 / 4).
                grid.Children.Add(button, i % 4, i / 4);
            }

            return grid;
        }
    }
}
