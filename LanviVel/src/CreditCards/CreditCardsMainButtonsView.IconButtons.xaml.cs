/*
 * Builds a column of five bordered icon buttons in code, each placed in its own equal-height row
 * of a grid. Every button sends its own id string as the parameter of the binding context's
 * MainButtonCommand. Each button is enabled through ChargeAmount and a converter. Its background
 * comes from a multi-binding that combines the selected button id, the button's own id and the
 * dark-theme flag. Converters and the icon font are looked up first in this view's resources and
 * then in the application's resources.
 */
using Syncfusion.XForms.Buttons;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    public partial class CreditCardsMainButtonsView : ContentView
    {
        private CreditCardsMainButtonsView creditCardsMainButtonsView;

        private void InitializeComponent()
        {
            creditCardsMainButtonsView = this;

            var buttonsGrid = new Grid();
            buttonsGrid.RowDefinitions.Add(new RowDefinition());
            buttonsGrid.RowDefinitions.Add(new RowDefinition());
            buttonsGrid.RowDefinitions.Add(new RowDefinition());
            buttonsGrid.RowDefinitions.Add(new RowDefinition());
            buttonsGrid.RowDefinitions.Add(new RowDefinition());

            buttonsGrid.Children.Add(CreateMainButton(0, "-1", "\uF858", "TT_ORDERDETAILS"));
            buttonsGrid.Children.Add(CreateMainButton(1, "0", "\uF38A", "TT_SWIPECARD"));
            buttonsGrid.Children.Add(CreateMainButton(2, "300", "\uF11C", "TT_KEYEDENTRY"));
            buttonsGrid.Children.Add(CreateMainButton(3, "1", "\uF389", "TT_DEBITSALE"));
            buttonsGrid.Children.Add(CreateMainButton(4, "2", "\uF095", "TT_VOICEAUTH"));

            Content = buttonsGrid;
        }

        private SfButton CreateMainButton(int row, string buttonId, string glyph, string captionPath)
        {
            var button = new SfButton
            {
                Margin = new Thickness(10, 5),
                BorderColor = Color.White,
                BorderWidth = 1,
                CommandParameter = buttonId,
                CornerRadius = new Thickness(8)
            };
            Grid.SetRow(button, row);

            // The path resolves against the inherited BindingContext, so every button shares one
            // command and tells itself apart only by its CommandParameter.
            button.SetBinding(SfButton.CommandProperty, new Binding("MainButtonCommand"));
            button.SetBinding(IsEnabledProperty, new Binding("ChargeAmount",
                converter: (IValueConverter)FindStaticResource("GreaterThanZeroBoolean")));

            // A multi-value converter receives these values as an array in the order they are
            // added, so reordering the Bindings changes what each converter index means.
            var backgroundBinding = new MultiBinding
            {
                Converter = (IMultiValueConverter)FindStaticResource("IntegerToTwoColorMultiConverter")
            };
            backgroundBinding.Bindings.Add(new Binding(".", source: "e"));
            // Binding through this view's BindingContext, not a fixed object, lets the colour
            // refresh when the context or its selected id changes.
            backgroundBinding.Bindings.Add(new Binding("BindingContext.SelectedRegularButtonId", source: this));
            backgroundBinding.Bindings.Add(new Binding(".", source: buttonId));
            backgroundBinding.Bindings.Add(new Binding(".", source: "Red"));
            backgroundBinding.Bindings.Add(new Binding("BindingContext.AppTheme.AppThemeDark", source: this));
            button.SetBinding(SfButton.BackgroundColorProperty, backgroundBinding);

            var contentGrid = new Grid();
            contentGrid.RowDefinitions.Add(new RowDefinition());
            // The caption row sizes to its text, and the star-sized first row gives the icon
            // whatever height is left.
            contentGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });

            var iconLabel = new Label
            {
                FontFamily = (string)FindStaticResource("FontAwesomeThin"),
                FontSize = 36,
                HorizontalOptions = LayoutOptions.Center,
                Text = glyph,
                TextColor = Color.White,
                VerticalOptions = LayoutOptions.Center
            };
            contentGrid.Children.Add(iconLabel);

            var captionLabel = new Label
            {
                Margin = new Thickness(0, 5),
                FontAttributes = FontAttributes.Bold,
                HorizontalTextAlignment = TextAlignment.Center,
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };
            Grid.SetRow(captionLabel, 1);
            captionLabel.SetBinding(Label.TextProperty, new Binding(captionPath));
            contentGrid.Children.Add(captionLabel);

            button.Content = contentGrid;
            return button;
        }

        /// <summary>
        /// Local resources win over application resources with the same key; a key found in neither
        /// gives null, which the casts above pass through unchanged.
        /// </summary>
        private object FindStaticResource(string key)
        {
            if (Resources != null && Resources.TryGetValue(key, out var localValue))
                return localValue;
            if (Application.Current?.Resources != null && Application.Current.Resources.TryGetValue(key, out var appValue))
                return appValue;
            return null;
        }
    }
}
