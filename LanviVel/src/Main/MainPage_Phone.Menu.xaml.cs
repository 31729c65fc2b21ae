/*
 * Builds a phone menu as a vertical stack whose controls are bound by property path, so their
 * text, commands, parameters and visibility come from the inherited binding context. Menu entries
 * share one command and differ only by their bound parameter, while logout binds its own command.
 */
using NormeVia;
using Xamarin.Forms;

namespace LanviVel.Views.Main
{
    public partial class MainPage_Phone : ContentPage
    {
        private StackLayout BuildMenu()
        {
            // Dotted paths bind through nested objects, so the colour follows a property of
            // AppTheme.
            frontPage.SetBinding(BackgroundColorProperty, "AppTheme.AppThemeDark");
            grdLogin.SetBinding(IsVisibleProperty, nameof(MainWindowViewModel.LoginScreenVisible));

            var permissionLabel = new Label();
            permissionLabel.SetBinding(Label.TextProperty, "CurrentUser.CurrentPermission.Permission1");

            var logoutButton = new Button();
            logoutButton.SetBinding(Button.CommandProperty, nameof(MainWindowViewModel.XamarinLogoutCommand));

            // Only this button also binds its text, to the same value it sends as its parameter,
            // and it shows only while the settle credit flag is true.
            var creditCardsButton = CreateMenuButton(nameof(MainWindowViewModel.TT_CREDITCARDS), nameof(MainWindowViewModel.XamarinSettleCreditButtonVisible));
            creditCardsButton.SetBinding(Button.TextProperty, nameof(MainWindowViewModel.TT_CREDITCARDS));

            var menu = new StackLayout();
            menu.Children.Add(permissionLabel);
            menu.Children.Add(logoutButton);
            // A null visibility path leaves the button visible.
            menu.Children.Add(CreateMenuButton(nameof(MainWindowViewModel.TT_NEWORDER), null));
            menu.Children.Add(CreateMenuButton(nameof(MainWindowViewModel.TT_VIEWORDERS), null));
            menu.Children.Add(creditCardsButton);
            menu.Children.Add(CreateMenuButton(nameof(MainWindowViewModel.TT_TIMECLOCK), null));
            menu.Children.Add(CreateMenuButton(nameof(MainWindowViewModel.TT_INVENTORY), "CurrentUser.CurrentPermission.AllowInventoryReceive"));
            menu.Children.Add(CreateMenuButton(nameof(MainWindowViewModel.TT_SETTINGS), "CurrentUser.CurrentPermission.AllowMobileDeviceSettings"));
            return menu;
        }

        private static Button CreateMenuButton(string parameterPath, string visiblePath)
        {
            var button = new Button();
            button.SetBinding(Button.CommandProperty, nameof(MainWindowViewModel.XamarinButtonCommand));
            // The parameter is the value found at this path, not the path string.
            button.SetBinding(Button.CommandParameterProperty, parameterPath);
            if (visiblePath != null)
            {
                button.SetBinding(IsVisibleProperty, visiblePath);
            }
            return button;
        }
    }
}
