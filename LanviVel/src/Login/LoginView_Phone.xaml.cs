/*
 * Builds the phone login screen in code rather than XAML and binds every part to the
 * LoginViewModel set as the binding context. The view model's NumberPadVisible and KeyboardVisible
 * flags decide whether the digit pad or the username and password fields are shown, and two switch
 * buttons flip between them. Pad keys, the switch buttons and the login button all send a string
 * id through NumberPadLoginButtonCommand. The Info and Sync buttons call view model commands
 * directly. Theme colors arrive as hex strings, and the nested converter turns them into colors.
 */
using LanviVel;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using System.Globalization;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using NormeVia;

namespace LanviVel.Views.Login
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class LoginView_Phone : ContentView
    {
        private LoginView_Phone loginPage;
        private StackLayout slKeyboard;
        /// <summary>
        /// This must be assigned before AddNumberPadButton runs, because each pad button is added
        /// straight into this grid.
        /// </summary>
        private Grid grdNumberPad;
        private StackLayout slBottomButtons;
        private SfButton btnConnectionSettings;
        private SfButton btnProgramInfo;
        private SfButton btnDatabaseUpdate;
        private SfBorder bdSyncDataMessage;

        public LoginView_Phone()
        {
            try
            {
                InitializeComponent();

                // Resolved from the shared Ioc container, so every login view gets whatever
                // LoginViewModel instance was registered there; throws if none was registered.
                BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<NormeVia.LoginViewModel>();
            }
            catch (Exception ex)
            {
                // Errors are only reported, so the view still appears, possibly without layout or
                // binding context.
                Crashes.TrackError(ex);
            }
        }

        /// <summary>
        /// The digits fill a 3x3 grid: digit 5 goes to column (5-1)%3 = 1, row (5-1)/3 = 1.
        /// </summary>
        private void InitializeComponent()
        {
            var themeColor = new ThemeColorConverter();

            loginPage = this;
            this.SetBinding(BackgroundColorProperty, new Binding("AppTheme.AppThemeDark", converter: themeColor));

            var slMain = new StackLayout { Padding = 20, Spacing = 10 };
            slMain.SetBinding(BackgroundColorProperty, new Binding("AppTheme.AppThemeLight", converter: themeColor));

            var lblHeader = new Label { FontSize = 24, HorizontalOptions = LayoutOptions.Center };
            lblHeader.SetBinding(Label.TextProperty, "HeaderText");
            lblHeader.SetBinding(Label.TextColorProperty, new Binding("AppTheme.AppThemeDark", converter: themeColor));
            slMain.Children.Add(lblHeader);

            var btnShowKeyboard = new Button { Text = "ABC", CommandParameter = "203" };
            btnShowKeyboard.SetBinding(Button.CommandProperty, "NumberPadLoginButtonCommand");
            btnShowKeyboard.SetBinding(IsVisibleProperty, "NumberPadVisible");
            slMain.Children.Add(btnShowKeyboard);

            var btnShowNumberPad = new Button { Text = "123", CommandParameter = "201" };
            btnShowNumberPad.SetBinding(BackgroundColorProperty, new Binding("AppTheme.AppThemeDark", converter: themeColor));
            btnShowNumberPad.SetBinding(Button.CommandProperty, "NumberPadLoginButtonCommand");
            btnShowNumberPad.SetBinding(IsVisibleProperty, "KeyboardVisible");
            slMain.Children.Add(btnShowNumberPad);

            slKeyboard = new StackLayout { Spacing = 10 };
            slKeyboard.SetBinding(BackgroundColorProperty, new Binding("AppTheme.AppThemeDark", converter: themeColor));
            slKeyboard.SetBinding(IsVisibleProperty, "KeyboardVisible");

            var txtUsername = new Entry();
            txtUsername.SetBinding(Entry.PlaceholderProperty, "TT_USERNAME");
            txtUsername.SetBinding(Entry.TextProperty, "UsernameText", BindingMode.TwoWay);
            slKeyboard.Children.Add(txtUsername);

            var txtPassword = new Entry { IsPassword = true };
            txtPassword.SetBinding(Entry.PlaceholderProperty, "TT_PASSWORD");
            txtPassword.SetBinding(Entry.TextProperty, "PasswordText", BindingMode.TwoWay);
            slKeyboard.Children.Add(txtPassword);

            var btnLogin = new Button { CommandParameter = "501" };
            btnLogin.SetBinding(Button.CommandProperty, "NumberPadLoginButtonCommand");
            btnLogin.SetBinding(Button.TextProperty, "TT_LOGIN");
            slKeyboard.Children.Add(btnLogin);
            slMain.Children.Add(slKeyboard);

            grdNumberPad = new Grid { RowSpacing = 5, ColumnSpacing = 5 };
            for (int i = 0; i < 3; i++)
                grdNumberPad.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Star });
            for (int i = 0; i < 4; i++)
                grdNumberPad.RowDefinitions.Add(new RowDefinition { Height = GridLength.Star });
            grdNumberPad.SetBinding(IsVisibleProperty, "NumberPadVisible");

            for (int digit = 1; digit <= 9; digit++)
                AddNumberPadButton(digit.ToString(), (digit - 1) % 3, (digit - 1) / 3, themeColor);
            AddNumberPadButton("C", 0, 3, null);
            AddNumberPadButton("0", 1, 3, themeColor);
            AddNumberPadButton("OK", 2, 3, null);
            slMain.Children.Add(grdNumberPad);

            var lblError = new Label { HorizontalOptions = LayoutOptions.Center };
            lblError.SetBinding(IsVisibleProperty, "NumberPadLoginErrorVisible");
            lblError.SetBinding(Label.TextProperty, "NumberPadLoginErrorText");
            slMain.Children.Add(lblError);

            slBottomButtons = new StackLayout { Orientation = StackOrientation.Horizontal, HorizontalOptions = LayoutOptions.Center };
            btnConnectionSettings = new SfButton { Text = "Connection" };
            btnConnectionSettings.Clicked += btnConnectionSettings_Clicked;
            btnProgramInfo = new SfButton { Text = "Info" };
            btnProgramInfo.Clicked += btnProgramInfo_Clicked;
            btnDatabaseUpdate = new SfButton { Text = "Sync" };
            btnDatabaseUpdate.Clicked += btnDatabaseUpdate_Clicked;
            slBottomButtons.Children.Add(btnConnectionSettings);
            slBottomButtons.Children.Add(btnProgramInfo);
            slBottomButtons.Children.Add(btnDatabaseUpdate);
            slMain.Children.Add(slBottomButtons);

            bdSyncDataMessage = new SfBorder { IsVisible = false };
            slMain.Children.Add(bdSyncDataMessage);

            Content = slMain;
        }

        /// <summary>
        /// Every pad key sends the view model's button id: its digit, 99 for "C" (delete) or 100 for
        /// "OK" (log in). A null converter leaves the button's default background.
        /// </summary>
        private void AddNumberPadButton(string key, int column, int row, IValueConverter themeColor)
        {
            // The parameter is an id string, not the label, so "C" becomes "99" and "OK" becomes
            // "100". A digit such as "7" is sent unchanged.
            var button = new Button { Text = key, CommandParameter = key == "C" ? "99" : key == "OK" ? "100" : key };
            if (themeColor != null)
                button.SetBinding(BackgroundColorProperty, new Binding("AppTheme.AppThemeDark", converter: themeColor));
            button.SetBinding(Button.CommandProperty, "NumberPadLoginButtonCommand");
            // The arguments are column and then row, so "0" lands in the middle cell of the bottom
            // row.
            grdNumberPad.Children.Add(button, column, row);
        }

        async void btnConnectionSettings_Clicked(System.Object sender, System.EventArgs e)
        {
        }

        /// <summary>
        /// This casts the binding context, so it relies on the constructor having set a
        /// LoginViewModel.
        /// </summary>
        async void btnProgramInfo_Clicked(System.Object sender, System.EventArgs e)
        {
            ((LoginViewModel)BindingContext).ProgramInfoCommand.Execute(null);
        }

        async void btnDatabaseUpdate_Clicked(System.Object sender, System.EventArgs e)
        {
            ((LoginViewModel)BindingContext).UpdateDatabaseCommand.Execute(null);
        }

        /// <summary>
        /// Each login view creates one instance and shares it across all its theme color bindings.
        /// </summary>
        private sealed class ThemeColorConverter : IValueConverter
        {
            public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
            {
                var hex = value as string;
                // A null or empty theme value gives Color.Default, not an exception from
                // Color.FromHex.
                return string.IsNullOrEmpty(hex) ? Color.Default : Color.FromHex(hex);
            }

            public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
            {
                // Turns a Color back into hex text. Any other value gives null.
                return value is Color color ? color.ToHex() : null;
            }
        }
    }
}
