/*
 * Builds the order-entry function panel in code: a single column of icon buttons and a
 * cancel-order popup stored in Resources. InitializeComponent creates the popup first so the
 * cancel button can pass it as its command parameter. It then adds grid rows whose heights follow
 * each button's visibility flag. The helpers give each function button shared styling and a
 * command binding, and build its icon-plus-caption content. Bindings resolve against the inherited
 * BindingContext.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Syncfusion.XForms.Buttons;
using Syncfusion.XForms.PopupLayout;
using System.Timers;
using Xamarin.CommunityToolkit.Extensions;

namespace LanviVel.Views.OrderEntry {
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class ButtonsView : ContentView {
        /// <summary>
        /// Constructor never throws.
        /// </summary>
        public ButtonsView() {
            try {
                // If loading throws, the error is reported and the view stays constructed,
                // possibly without its layout.
                InitializeComponent();
            } catch (Exception e) {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(e);
            }
        }

        void ScrollToTop() {
        }

		/// <summary>
		/// Font file and family name joined by '#', shared by every icon label and the all-buttons
		/// glyph.
		/// </summary>
		private const string FontAwesomeRegular = "fa-regular-400.ttf#Font Awesome 5 Pro Regular";

		private ButtonsView buttonsView;
		private Grid svButtons;
		/// <summary>
		/// Kept as a field because the gratuity and discount buttons bind their height requests to
		/// this button's Height.
		/// </summary>
		private SfButton btnInfo;


		/// <summary>
		/// Rows by index are info 0, misc 1, add note 2, gratuity 3 (auto height, sized from the
		/// info button), discount 4, all-buttons 5 and cancel 6. Only rows 0, 1, 2 and 4 follow
		/// visibility flags.
		/// </summary>
		private void InitializeComponent()
		{
			buttonsView = this;

			var cancelOrderDialog = new SfPopupLayout { OverlayMode = OverlayMode.Blur };
			var popupView = new PopupView
			{
				Margin = new Thickness(20, 0),
				AppearanceMode = AppearanceMode.TwoButton,
				HeightRequest = 250
			};
			popupView.SetBinding(PopupView.AcceptButtonTextProperty, "TT_CANCELORDER");
			popupView.SetBinding(PopupView.AcceptCommandProperty, "XamarinCancelConfirmationCommand");
			popupView.SetBinding(PopupView.DeclineButtonTextProperty, "TT_RETURNTOORDER");
			popupView.PopupStyle = new PopupStyle
			{
				AcceptButtonBackgroundColor = Color.Firebrick,
				AcceptButtonTextColor = Color.White,
				BlurIntensity = BlurIntensity.Dark,
				DeclineButtonBackgroundColor = Color.Gray,
				DeclineButtonTextColor = Color.White,
				HeaderFontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
				HeaderTextColor = Color.White
			};
			popupView.HeaderTemplate = new DataTemplate(CreateCancelOrderHeader);
			popupView.ContentTemplate = new DataTemplate(CreateCancelOrderContent);
			cancelOrderDialog.PopupView = popupView;
			Resources = new ResourceDictionary { { "CancelOrderDialog", cancelOrderDialog } };

			var starConverter = (IValueConverter)Application.Current.Resources["BoolToGridLengthStarConverter"];
			var booleanMultiConverter = (IMultiValueConverter)Application.Current.Resources["BooleanMultiConverter"];

			var buttonsGrid = new Grid
			{
				Margin = new Thickness(5, 5, 0, 5),
				Padding = new Thickness(0),
				VerticalOptions = LayoutOptions.Fill,
				WidthRequest = 50
			};
			Grid.SetColumn(buttonsGrid, 0);
			buttonsGrid.SetBinding(VisualElement.IsVisibleProperty, new MultiBinding
			{
				Converter = (IMultiValueConverter)Application.Current.Resources["BooleanOrToBooleanMultiConverter"],
				Bindings = { new Binding("SplitMethodVisible"), new Binding("CombineOrderVisible") }
			});
			buttonsGrid.RowDefinitions.Add(CreateRow("InfoButtonVisible", starConverter));
			buttonsGrid.RowDefinitions.Add(CreateRow("MiscButtonVisible", starConverter));
			buttonsGrid.RowDefinitions.Add(CreateRow("AddNoteButtonVisible", starConverter));
			buttonsGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
			buttonsGrid.RowDefinitions.Add(CreateRow("DiscountButtonVisible", starConverter));
			buttonsGrid.RowDefinitions.Add(new RowDefinition());
			buttonsGrid.RowDefinitions.Add(new RowDefinition());

			btnInfo = CreateFunctionButton(0, "INFO");
			btnInfo.SetBinding(VisualElement.IsVisibleProperty, "InfoButtonVisible");
			btnInfo.Content = CreateButtonContent("\uF129", "TT_INFO");
			buttonsGrid.Children.Add(btnInfo);

			var miscButton = CreateFunctionButton(1, "MISC");
			miscButton.HorizontalTextAlignment = TextAlignment.Start;
			miscButton.VerticalTextAlignment = TextAlignment.Center;
			miscButton.SetBinding(VisualElement.IsEnabledProperty, "CurrentUser.CurrentPermission.AllowMiscItems");
			miscButton.SetBinding(VisualElement.IsVisibleProperty, "MiscButtonVisible");
			miscButton.Content = CreateButtonContent("\uF11C", "TT_MISC");
			buttonsGrid.Children.Add(miscButton);

			var addNoteButton = CreateFunctionButton(2, "ADDNOTE");
			addNoteButton.SetBinding(VisualElement.IsVisibleProperty, "AddNoteButtonVisible");
			addNoteButton.Content = CreateButtonContent("\uF249", "TT_ADDNOTE");
			buttonsGrid.Children.Add(addNoteButton);

			var gratuityButton = CreateFunctionButton(3, "ADDGRATUITY");
			gratuityButton.SetBinding(VisualElement.HeightRequestProperty, new Binding("Height", source: btnInfo));
			gratuityButton.VerticalOptions = LayoutOptions.Fill;
			gratuityButton.SetBinding(VisualElement.IsVisibleProperty, new MultiBinding
			{
				Converter = booleanMultiConverter,
				Bindings = { new Binding("CurrentUser.CurrentPermission.OrderEntryScreenGratuityButton"), new Binding("GratuityButtonVisible") }
			});
			gratuityButton.Content = CreateButtonContent("\uF646", "TT_GRATUITY");
			buttonsGrid.Children.Add(gratuityButton);

			var discountButton = CreateFunctionButton(4, "DISCOUNT");
			discountButton.SetBinding(VisualElement.HeightRequestProperty, new Binding("Height", source: btnInfo));
			discountButton.SetBinding(VisualElement.IsVisibleProperty, new MultiBinding
			{
				Converter = booleanMultiConverter,
				Bindings = { new Binding("DiscountButtonEnabled"), new Binding("DiscountButtonVisible") }
			});
			discountButton.Content = CreateButtonContent("\uF307", "TT_DISCOUNT");
			buttonsGrid.Children.Add(discountButton);

			var allButtonsButton = CreateFunctionButton(5, "ALLBUTTONS");
			allButtonsButton.FontFamily = FontAwesomeRegular;
			allButtonsButton.FontSize = 32;
			allButtonsButton.Text = "\uF141";
			buttonsGrid.Children.Add(allButtonsButton);

			var cancelButton = new SfButton
			{
				BackgroundColor = Color.Firebrick,
				BorderColor = Color.White,
				BorderWidth = 1,
				CommandParameter = cancelOrderDialog,
				CornerRadius = new Thickness(5)
			};
			Grid.SetRow(cancelButton, 6);
			cancelButton.SetBinding(SfButton.CommandProperty, new Binding("XamarinCancelCommand", BindingMode.OneTime));
			cancelButton.Content = CreateButtonContent("\uF053", "TT_CANCEL");
			buttonsGrid.Children.Add(cancelButton);

			svButtons = new Grid();
			svButtons.Children.Add(buttonsGrid);
			Content = svButtons;
		}

		/// <summary>
		/// The row height follows the button's visibility flag through the app-level star
		/// converter, so a hidden button's row can collapse instead of leaving a gap.
		/// </summary>
		private static RowDefinition CreateRow(string visiblePath, IValueConverter starConverter)
		{
			var row = new RowDefinition();
			row.SetBinding(RowDefinition.HeightProperty, new Binding(visiblePath, converter: starConverter));
			return row;
		}

		/// <summary>
		/// Every function button shares GuestCheckButtonCommand, and the string parameter tells the
		/// command which button was pressed. The command binding is OneTime, so it is not refreshed
		/// if the context later replaces the command.
		/// </summary>
		private static SfButton CreateFunctionButton(int row, string parameter)
		{
			var button = new SfButton
			{
				BorderColor = Color.White,
				BorderWidth = 1,
				CommandParameter = parameter,
				CornerRadius = new Thickness(5)
			};
			// Only the row is set; the column stays 0, the grid's single column.
			Grid.SetRow(button, row);
			button.SetBinding(SfButton.BackgroundColorProperty, "AppTheme.OrderEntryScreenFunctions");
			button.SetBinding(SfButton.CommandProperty, new Binding("GuestCheckButtonCommand", BindingMode.OneTime));
			return button;
		}

		private static Grid CreateButtonContent(string icon, string textPath)
		{
			var content = new Grid();
			// The fixed 55-unit column keeps the icons aligned across buttons whatever the caption
			// length.
			content.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(55) });
			// The caption column takes the width left after the icon column.
			content.ColumnDefinitions.Add(new ColumnDefinition());

			var iconLabel = new Label
			{
				FontFamily = FontAwesomeRegular,
				FontSize = 32,
				HorizontalTextAlignment = TextAlignment.Center,
				LineBreakMode = LineBreakMode.WordWrap,
				Text = icon,
				TextColor = Color.White,
				VerticalOptions = LayoutOptions.Center,
				VerticalTextAlignment = TextAlignment.Center
			};
			content.Children.Add(iconLabel);

			var textLabel = new Label
			{
				FontAttributes = FontAttributes.Bold,
				HorizontalTextAlignment = TextAlignment.Start,
				LineBreakMode = LineBreakMode.WordWrap,
				TextColor = Color.White,
				VerticalTextAlignment = TextAlignment.Center
			};
			// Micro size is resolved for this label instance.
			textLabel.FontSize = Device.GetNamedSize(NamedSize.Micro, textLabel);
			Grid.SetColumn(textLabel, 1);
			// The caption is a binding path on the context, so labels follow that context's text.
			textLabel.SetBinding(Label.TextProperty, new Binding(textPath, BindingMode.OneWay));
			content.Children.Add(textLabel);

			return content;
		}
	
    }
}
