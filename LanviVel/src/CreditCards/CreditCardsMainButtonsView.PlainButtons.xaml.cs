/*
 * Builds a one-row grid of five equal-width buttons in code and sets it as the view's content.
 * Each button binds by property name, so it only works once a binding context with those
 * properties is present.
 */
using NormeVia.ViewModels.CreditCards;
using Xamarin.Forms;

namespace LanviVel.Views.CreditCards
{
    /// <summary>
    /// The row of payment buttons on the credit-card page: order details, swipe card,
    /// keyed entry, debit sale and voice authorisation.
    /// </summary>
    public partial class CreditCardsMainButtonsView : ContentView
    {
        public CreditCardsMainButtonsView() => InitializeComponent();

        private void InitializeComponent()
        {
            var grid = new Grid();

            AddButton(grid, 0, nameof(CreditCardsViewModel.TT_ORDERDETAILS));
            AddButton(grid, 1, nameof(CreditCardsViewModel.TT_SWIPECARD));
            AddButton(grid, 2, nameof(CreditCardsViewModel.TT_KEYEDENTRY));
            AddButton(grid, 3, nameof(CreditCardsViewModel.TT_DEBITSALE));
            AddButton(grid, 4, nameof(CreditCardsViewModel.TT_VOICEAUTH));

            Content = grid;
        }

        /// <summary>
        /// Each call adds one star column, so columns 0 to 4 must be added in order for each button
        /// to get its own cell.
        /// </summary>
        private static void AddButton(Grid grid, int column, string textPath)
        {
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Star });

            var button = new Button();
            button.SetBinding(Button.CommandProperty, nameof(CreditCardsViewModel.MainButtonCommand));
            // Every button sends ChargeAmount to the same command, so the buttons differ only in
            // their text.
            button.SetBinding(Button.CommandParameterProperty, nameof(CreditCardsViewModel.ChargeAmount));
            button.SetBinding(Button.TextProperty, textPath);

            grid.Children.Add(button, column, 0);
        }
    }
}
