using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class GratuityPage : ContentPage
    {
        /// <summary>
        /// Key text doubles as the command parameter, so the view model receives the digits as
        /// typed here ("00" two zeros); "C" sends 99, which clears the amount.
        /// </summary>
        private static readonly string[] NumberPadKeys =
        {
            "1", "2", "3",
            "4", "5", "6",
            "7", "8", "9",
            "00", "0", "C"
        };

        /// <summary>
        /// The layout built here goes above the enter key that the XAML holds; the page shares the
        /// app-wide OrderEntryViewModel, as the other order entry pages do.
        /// </summary>
        public GratuityPage()
        {
            InitializeComponent();
            BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            gratuityLayout.Children.Insert(0, BuildGratuityLayout());
        }

        private View BuildGratuityLayout()
        {
            var fixedGratuity3Button = new Button();
            // Text and parameter bind to the same property, so the command gets the amount shown
            // on the button (as text, which the command takes).
            fixedGratuity3Button.SetBinding(Button.TextProperty, nameof(OrderEntryViewModel.FixedGratuityAmount3));
            fixedGratuity3Button.SetBinding(Button.CommandParameterProperty, nameof(OrderEntryViewModel.FixedGratuityAmount3), stringFormat: "{0}");
            fixedGratuity3Button.SetBinding(Button.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));

            // The icon button closes the page.
            var guestCheckButton = new Button { CommandParameter = "POPASYNC1" };
            guestCheckButton.SetBinding(Button.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));

            var fixedGratuity4Button = new Button();
            fixedGratuity4Button.SetBinding(Button.TextProperty, nameof(OrderEntryViewModel.FixedGratuityAmount4));
            fixedGratuity4Button.SetBinding(Button.CommandParameterProperty, nameof(OrderEntryViewModel.FixedGratuityAmount4), stringFormat: "{0}");
            fixedGratuity4Button.SetBinding(Button.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));

            var themeImage = new Image();
            themeImage.SetBinding(Image.SourceProperty, "AppTheme.AppThemeDark");

            var promptLabel = new Label();
            promptLabel.SetBinding(Label.TextProperty, "TT_ENTERTHEGRATUITYAMOUNT");

            var amountEntry = new Entry();
            amountEntry.SetBinding(Entry.TextProperty, nameof(OrderEntryViewModel.GratuityAmountText));

            var errorLabel = new Label();
            errorLabel.SetBinding(VisualElement.IsVisibleProperty, nameof(OrderEntryViewModel.GratuityAmountErrorVisible));

            var numberPad = new Grid();
            // Every key binds the same command; only the parameter tells keys apart.
            for (int i = 0; i < NumberPadKeys.Length; i++)
            {
                var keyButton = new Button
                {
                    Text = NumberPadKeys[i],
                    CommandParameter = NumberPadKeys[i] == "C" ? "99" : NumberPadKeys[i]
                };
                keyButton.SetBinding(Button.CommandProperty, nameof(OrderEntryViewModel.GratuityNumberPadButtonCommand));
                // Four rows of three: key index i lands in column i % 3, row i / 3, so "0" (i =
                // 10) goes to column 1, row 3.
                numberPad.Children.Add(keyButton, i % 3, i / 3);
            }

            // Prompt, entry, error hint and pad sit in one layout so a single binding shows or
            // hides them together.
            var numberPadLayout = new StackLayout
            {
                Children = { themeImage, promptLabel, amountEntry, errorLabel, numberPad }
            };
            numberPadLayout.SetBinding(VisualElement.IsVisibleProperty, nameof(OrderEntryViewModel.GratuityNumberPadVisible));

            return new StackLayout
            {
                Children =
                {
                    fixedGratuity3Button,
                    guestCheckButton,
                    fixedGratuity4Button,
                    numberPadLayout
                }
            };
        }
    }
}
