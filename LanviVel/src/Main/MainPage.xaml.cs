/*
 * MainPage builds its whole layout in code: a header with the welcome text, current role and a
 * logout button, six tile buttons in a three-column grid, and a sign-in overlay that covers every
 * cell. The constructor first builds the layout, then puts the sign-in view into that overlay, and
 * then binds the page to the main window view model. The tiles all share XamarinButtonCommand, and
 * each tile tells the command which one was tapped by its string parameter. The Back button never
 * leaves the page; it only brings the sign-in overlay back.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia;
using LanviVel.Utilities;
using Microsoft.AppCenter.Crashes;
using FontAwesome;
using LanviVel.ViewModels;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using LormeTia;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Essentials;
using LanviVel.Views.TimeClock;

namespace LanviVel.Views.Main
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class MainPage : ContentPage
    {
        private MainPage frontPage;
        /// <summary>
        /// Created inside InitializeComponent, spanning all three rows and columns; its visibility
        /// follows LoginScreenVisible.
        /// </summary>
        private Grid grdLogin;
        public MainPage()
        {
            try
            {
                InitializeComponent();
                
                // This must come after InitializeComponent, because grdLogin is only created
                // there; if it is still null, the catch below swallows the failure.
                var loginPage = new LanviVel.Views.Login.LoginView();
                grdLogin.Children.Add(loginPage);
                // Setting BindingContext after the layout exists resolves every binding at once,
                // including the OneTime command bindings.
                BindingContext =  ServiceReferences.MainWindowRef();

                MainPageShared.InitializeMessenger(this);
            }
            catch(Exception ex)
            {
                // Any failure is reported and swallowed, so the page still appears, possibly
                // without the sign-in view or binding.
                Crashes.TrackError(ex);
            }
        }

        protected override bool OnBackButtonPressed()
        {
            try
            {
                // Back never leaves the app: true always consumes the press, and it only switches
                // to the sign-in screen when that screen is hidden.
                if (ServiceReferences.MainWindowRef().LoginScreenVisible)
                {
                    return true;
                }

                ServiceReferences.MainWindowRef().LoginScreenVisible=true;

                return true;
            }
            catch(Exception ex)
            {
                Crashes.TrackError(ex);
                // Returning false lets the platform handle the press, so only a failure while
                // checking or setting the flag can close the page or app.
                return false;
            }
        }

        /// <summary>
        /// This is null whenever the BindingContext is not a MainWindowViewModel.
        /// </summary>
        MainWindowViewModel ViewModel => this.BindingContext as MainWindowViewModel;

        

        /// <summary>
        /// Row 0 sizes to the header and rows 1 and 2 split the rest; the overlay is added last so
        /// it draws above the tiles.
        /// </summary>
        private void InitializeComponent()
        {
            frontPage = this;
            Title = "MainPage";
            this.SetBinding(BackgroundColorProperty, "AppTheme.AppThemeDark");
            NavigationPage.SetHasNavigationBar(this, false);

            // Header: welcome text, current role and logout
            var welcomeLabel = new Label
            {
                Margin = new Thickness(0, 20, 0, 10),
                FontSize = Device.GetNamedSize(NamedSize.Large, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                TextColor = Color.White
            };
            welcomeLabel.SetBinding(Label.TextProperty,
                CreateMultiBinding("CombineStringsToUpperConverter", "TT_WELCOME", "CurrentUser.FullNameFirstLast"));

            var permissionLabel = new Label
            {
                FontAttributes = FontAttributes.Bold,
                FontSize = Device.GetNamedSize(NamedSize.Small, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };
            permissionLabel.SetBinding(Label.TextProperty,
                new Binding("CurrentUser.CurrentPermission.Permission1", converter: (IValueConverter)Resource("ToUpperConverter")));

            var permissionBorder = new SfBorder
            {
                Margin = new Thickness(350, 0),
                Padding = new Thickness(10),
                BackgroundColor = Color.DimGray,
                BorderWidth = 0,
                CornerRadius = new Thickness(7),
                WidthRequest = 200,
                Content = permissionLabel
            };

            var userPanel = new StackLayout { Orientation = StackOrientation.Vertical };
            Grid.SetColumnSpan(userPanel, 2);
            userPanel.Children.Add(welcomeLabel);
            userPanel.Children.Add(permissionBorder);

            var logoutButton = new SfButton
            {
                Margin = new Thickness(0, 20, 0, 0),
                Padding = new Thickness(10),
                BackgroundColor = Color.Transparent,
                BorderColor = Color.White,
                BorderWidth = 0,
                CornerRadius = new Thickness(7),
                FontFamily = (string)Resource("FontAwesomeRegular"),
                FontSize = 50,
                HorizontalOptions = LayoutOptions.End,
                Text = "\uF08B",
                TextColor = Color.White,
                VerticalOptions = LayoutOptions.Center
            };
            Grid.SetColumn(logoutButton, 1);
            logoutButton.SetBinding(SfButton.CommandProperty, new Binding("XamarinLogoutCommand", BindingMode.OneTime));

            var header = new Grid { Margin = new Thickness(0, 0, 0, 25) };
            Grid.SetColumnSpan(header, 3);
            header.ColumnDefinitions.Add(new ColumnDefinition());
            header.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(150) });
            header.Children.Add(userPanel);
            header.Children.Add(logoutButton);

            // Tiles
            var newOrderButton = CreateTileButton(Color.DarkGreen, "neworder", "\uF543", "TT_NEWORDER",
                new Thickness(0), TextAlignment.Center);
            Grid.SetRow(newOrderButton, 1);

            var viewOrdersButton = CreateTileButton(Color.SteelBlue, "vieworders", "\uF0CB", "TT_VIEWORDERS",
                new Thickness(0, 0, 0, 25), TextAlignment.End);
            Grid.SetRow(viewOrdersButton, 1);
            Grid.SetColumn(viewOrdersButton, 1);

            var creditCardsDisabledButton = CreateTileButton(Color.DarkSlateBlue, null, "\uF09D", "TT_CREDITCARDS",
                new Thickness(0, 0, 0, 25), TextAlignment.End);
            Grid.SetRow(creditCardsDisabledButton, 1);
            Grid.SetColumn(creditCardsDisabledButton, 2);
            creditCardsDisabledButton.IsEnabled = false;
            creditCardsDisabledButton.Opacity = 0.5;
            creditCardsDisabledButton.SetBinding(IsVisibleProperty,
                CreateMultiBinding("BooleanMultiConverterNOT", "XamarinSettleCreditButtonVisible", "CurrentUser.CurrentPermission.AllowCreditCardSale"));

            var creditCardsButton = CreateTileButton(Color.DarkSlateBlue, "creditcards", "\uF09D", "TT_CREDITCARDS",
                new Thickness(0, 0, 0, 25), TextAlignment.End);
            Grid.SetRow(creditCardsButton, 1);
            Grid.SetColumn(creditCardsButton, 2);
            creditCardsButton.SetBinding(IsVisibleProperty,
                CreateMultiBinding("BooleanMultiConverter", "XamarinSettleCreditButtonVisible", "CurrentUser.CurrentPermission.AllowCreditCardSale"));

            var timeClockButton = CreateTileButton(Color.Sienna, "timeclock", "\uF4FD", "TT_TIMECLOCK",
                new Thickness(0, 0, 0, 25), TextAlignment.End);
            Grid.SetRow(timeClockButton, 2);
            Grid.SetColumn(timeClockButton, 0);
            timeClockButton.SetBinding(IsVisibleProperty,
                CreateMultiBinding("TimeClockButtonEnabledMultiConverter", "CurrentUser.CurrentPermission.AllowTimeClock", "SevenShiftsSettings.SevenShiftsTimePunchEnabled"));

            var inventoryButton = CreateTileButton(Color.DarkMagenta, "inventory", "\uF465", "TT_INVENTORY",
                new Thickness(0, 0, 0, 25), TextAlignment.End);
            Grid.SetRow(inventoryButton, 2);
            Grid.SetColumn(inventoryButton, 1);
            inventoryButton.SetBinding(IsVisibleProperty, "CurrentUser.CurrentPermission.AllowInventoryReceive");

            var settingsButton = CreateTileButton(Color.DimGray, "settings", "\uF085", "TT_SETTINGS",
                new Thickness(0, 0, 0, 25), TextAlignment.End);
            Grid.SetRow(settingsButton, 2);
            Grid.SetColumn(settingsButton, 2);
            settingsButton.SetBinding(IsVisibleProperty, "CurrentUser.CurrentPermission.AllowMobileDeviceSettings");

            // Login overlay
            grdLogin = new Grid();
            Grid.SetRowSpan(grdLogin, 3);
            Grid.SetColumnSpan(grdLogin, 3);
            grdLogin.SetBinding(IsVisibleProperty, "LoginScreenVisible");

            var layout = new Grid();
            layout.ColumnDefinitions.Add(new ColumnDefinition());
            layout.ColumnDefinitions.Add(new ColumnDefinition());
            layout.ColumnDefinitions.Add(new ColumnDefinition());
            layout.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
            layout.RowDefinitions.Add(new RowDefinition());
            layout.RowDefinitions.Add(new RowDefinition());
            layout.Children.Add(header);
            layout.Children.Add(newOrderButton);
            layout.Children.Add(viewOrdersButton);
            layout.Children.Add(creditCardsDisabledButton);
            layout.Children.Add(creditCardsButton);
            layout.Children.Add(timeClockButton);
            layout.Children.Add(inventoryButton);
            layout.Children.Add(settingsButton);
            layout.Children.Add(grdLogin);

            Content = layout;
        }

        /// <summary>
        /// The new order tile passes a zero margin and a centred caption, while every other tile
        /// passes a bottom margin of 25 and aligns its caption to the end.
        /// </summary>
        private SfButton CreateTileButton(Color background, string commandParameter, string glyph, string captionPath,
            Thickness captionMargin, TextAlignment captionAlignment)
        {
            var button = new SfButton
            {
                Margin = new Thickness(10),
                BackgroundColor = background,
                BorderColor = Color.White,
                BorderWidth = 1,
                CornerRadius = new Thickness(12)
            };
            // Without a command parameter the tile gets no command, so a tap does nothing. The
            // greyed-out card tile relies on this.
            if (commandParameter != null)
            {
                // OneTime only picks up the command when the BindingContext is set. Replacing the
                // command property later does not rebind it.
                button.SetBinding(SfButton.CommandProperty, new Binding("XamarinButtonCommand", BindingMode.OneTime));
                button.CommandParameter = commandParameter;
            }

            // The icon sets no row, so it sits in row 0, the taller star row.
            var icon = new Label
            {
                FontAttributes = FontAttributes.Bold,
                FontFamily = (string)Resource("FontAwesomeThin"),
                FontSize = 72,
                HorizontalTextAlignment = TextAlignment.Center,
                Text = glyph,
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };

            var caption = new Label
            {
                Margin = captionMargin,
                FontSize = Device.GetNamedSize(NamedSize.Large, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                LineBreakMode = LineBreakMode.WordWrap,
                TextColor = Color.White,
                VerticalTextAlignment = captionAlignment
            };
            Grid.SetRow(caption, 1);
            // captionPath is a view model path such as "TT_NEWORDER", so the caption follows that
            // property.
            caption.SetBinding(Label.TextProperty, captionPath);

            var content = new Grid();
            // With a 1.5 star row against a 1 star row, the icon takes 60% of the tile height and
            // the caption takes 40%.
            content.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1.5, GridUnitType.Star) });
            content.RowDefinitions.Add(new RowDefinition());
            content.Children.Add(icon);
            content.Children.Add(caption);

            button.Content = content;
            return button;
        }

        /// <summary>
        /// The two credit card tiles share one cell and use this with the same two paths; which
        /// tile shows depends on the two converters.
        /// </summary>
        private static MultiBinding CreateMultiBinding(string converterKey, params string[] paths)
        {
            // The resource must implement IMultiValueConverter, or this cast throws.
            var multiBinding = new MultiBinding { Converter = (IMultiValueConverter)Resource(converterKey) };
            // The converter receives the values in the same order as these paths, so swapping
            // arguments changes what it sees.
            foreach (var path in paths)
                multiBinding.Bindings.Add(new Binding(path));
            // The converter key is read from application resources each time this is called.
            return multiBinding;
        }

        /// <summary>
        /// The indexer throws if the key is not present in the application resources.
        /// </summary>
        private static object Resource(string key) => Application.Current.Resources[key];
    
    }
}
