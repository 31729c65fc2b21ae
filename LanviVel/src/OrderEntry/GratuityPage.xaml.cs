/*
 * Builds the gratuity page's view tree in code, binding every title, caption, value, visibility
 * flag and command by string path to the page's inherited binding context. CreateGratuityLayout
 * stacks a row of three tab buttons, a grid of automatic-gratuity settings with an editable
 * amount, and a row of preset-amount buttons. The three static helpers create the repeated buttons
 * and the caption/value label pairs. The two grid fields refer to these grids only after
 * CreateGratuityLayout has run.
 */
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry
{
    public partial class GratuityPage : ContentPage
    {
        private View CreateGratuityLayout()
        {
            // Title and background are bound rather than set, so they follow later changes to
            // these properties on the binding context.
            this.SetBinding(TitleProperty, "TT_GRATUITY");
            this.SetBinding(BackgroundColorProperty, "AppTheme.AppThemeDark");

            var tabButtons = new Grid();
            // The three tabs take columns 0 to 2 of row 0, share one command, and differ only in
            // their bound text.
            tabButtons.Children.Add(CreateCommandButton("TT_AUTOMATICGRATUITY"), 0, 0);
            tabButtons.Children.Add(CreateCommandButton("TT_PERCENTAGE"), 1, 0);
            tabButtons.Children.Add(CreateCommandButton("TT_FIXEDAMOUNT"), 2, 0);

            grdAutomaticGratuity = new Grid();
            grdAutomaticGratuity.SetBinding(IsVisibleProperty, "AutomaticGratuityVisible");

            var settingsLabel = new Label();
            settingsLabel.SetBinding(Label.TextProperty, "TT_AUTOMATICGRATUITYSETTINGS");
            // The left, right, top, bottom overload makes the heading span columns 0 and 1 of row
            // 0, above the two-column rows that follow.
            grdAutomaticGratuity.Children.Add(settingsLabel, 0, 2, 0, 1);

            // Rows 1 to 5 each put a caption in column 0 and its value in column 1, so the amount
            // pair below takes row 6.
            AddSettingRow(grdAutomaticGratuity, 1, "TT_ORDERTYPE", "CurrentOrderInfo.OrderType.OrderType1");
            AddSettingRow(grdAutomaticGratuity, 2, "TT_MINIMUMGUESTS", "CurrentOrderInfo.OrderType.GratuityMinimumGuestText");
            AddSettingRow(grdAutomaticGratuity, 3, "TT_GRATUITY", "CurrentOrderInfo.OrderType.GratuityAmountPercentText");
            AddSettingRow(grdAutomaticGratuity, 4, "TT_INCLUDETAX", "CurrentOrderInfo.OrderType.IncludeTaxInGratuityCalculationText");
            AddSettingRow(grdAutomaticGratuity, 5, "TT_EXCLUDEDISCOUNTS", "CurrentOrderInfo.OrderType.ExcludeDiscountFromMandatoryGratuityText");

            var amountLabel = new Label();
            amountLabel.SetBinding(Label.TextProperty, "TT_AMOUNT");
            grdAutomaticGratuity.Children.Add(amountLabel, 0, 6);

            var amountEntry = new Entry { Keyboard = Keyboard.Numeric };
            // TwoWay writes the typed text back to the order's gratuity amount as well as showing
            // it.
            amountEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.GratuityAmount", BindingMode.TwoWay);
            grdAutomaticGratuity.Children.Add(amountEntry, 1, 6);

            grdGratuityPercent = new Grid();
            grdGratuityPercent.SetBinding(IsVisibleProperty, "GratuityButtonsVisible");
            grdGratuityPercent.Children.Add(CreateAmountButton("FixedGratuityAmount1"), 0, 0);
            grdGratuityPercent.Children.Add(CreateAmountButton("FixedGratuityAmount2"), 1, 0);

            var otherButton = new Button();
            otherButton.SetBinding(Button.CommandProperty, "GuestCheckButtonCommand");
            grdGratuityPercent.Children.Add(otherButton, 2, 0);

            var layout = new StackLayout();
            layout.Children.Add(tabButtons);
            layout.Children.Add(grdAutomaticGratuity);
            layout.Children.Add(grdGratuityPercent);
            return layout;
        }

        private static Button CreateCommandButton(string textPath)
        {
            var button = new Button();
            button.SetBinding(Button.CommandProperty, "GuestCheckButtonCommand");
            button.SetBinding(Button.TextProperty, textPath);
            return button;
        }

        private static Button CreateAmountButton(string amountPath)
        {
            var button = new Button();
            button.SetBinding(Button.CommandProperty, "GuestCheckButtonCommand");
            // The parameter and the text share one path, so the value sent to the command always
            // matches the value shown; with FixedGratuityAmount1, for example, that one property
            // supplies both.
            button.SetBinding(Button.CommandParameterProperty, amountPath);
            button.SetBinding(Button.TextProperty, amountPath);
            return button;
        }

        /// <summary>
        /// Both labels go into the given row, so two calls with the same row would put their labels
        /// into the same cells.
        /// </summary>
        private static void AddSettingRow(Grid grid, int row, string captionPath, string valuePath)
        {
            var caption = new Label();
            caption.SetBinding(Label.TextProperty, captionPath);
            grid.Children.Add(caption, 0, row);

            var value = new Label();
            value.SetBinding(Label.TextProperty, valuePath);
            grid.Children.Add(value, 1, row);
        }
    }
}
