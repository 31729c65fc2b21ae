/*
 * Builds the bar menu page in code. The page has a header row, a row of six upcharge buttons, a
 * multi-select list of bar menu items, and a hidden modifiers panel. Every binding resolves
 * against the OrderEntryViewModel that the constructor sets as BindingContext. Each list gets its
 * item views from a loader object. The loader's LoadDataTemplate creates a fresh button from one
 * of the page's template properties.
 */
using Syncfusion.ListView.XForms;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using Xamarin.Forms;
using LanviVel.Services;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.Messaging;
using System.Collections.Concurrent;
using Xamarin.Forms.Xaml;
using LormeTia;
using System;
using Xamarin.Essentials;

namespace LanviVel.Views.OrderEntry
{
    public partial class BarMenuPage : ContentPage
    {
        private BarMenuPage barMenuView;
        private Grid grdBarModifiers;
        private SfListView lvBarModifiers;
        private MultiBinding BarMenuUpcharge1, BarMenuUpcharge2, BarMenuUpcharge3, BarMenuUpcharge4, BarMenuUpcharge5, BarMenuUpcharge6;

        public BarMenuPage()
        {
            // This builds the whole view tree before the view model exists. Its bindings take
            // effect once BindingContext is assigned on the next line, since child elements
            // inherit that context.
            InitializeComponent();
            // The page binds the order entry view model's bar menu, as its sibling pages do.
            BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<OrderEntryViewModel>();
        }

        /// <summary>
        /// barMenuView is set first because the item templates use it as the binding source for
        /// their commands.
        /// </summary>
        private void InitializeComponent()
        {
            barMenuView = this;

            var navigationBarStyle = new Style(typeof(NavigationPage));
            navigationBarStyle.Setters.Add(new Setter { Property = NavigationPage.BarBackgroundColorProperty, Value = Color.FromHex("#00CC00") });
            navigationBarStyle.Setters.Add(new Setter { Property = NavigationPage.BarTextColorProperty, Value = Color.White });
            var pageResources = new ResourceDictionary();
            pageResources.Add(navigationBarStyle);
            Resources = pageResources;

            this.SetBinding(Page.TitleProperty, "SelectedMenuCategoryName");
            this.SetBinding(VisualElement.BackgroundColorProperty, "AppTheme.AppThemeDark");

            var mainGrid = new Grid { Margin = new Thickness(10) };
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Star });
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });

            var headerRow = new StackLayout
            {
                Margin = new Thickness(5, 0),
                HorizontalOptions = LayoutOptions.Fill,
                Orientation = StackOrientation.Horizontal
            };
            mainGrid.Children.Add(headerRow);

            var upchargeRow = new StackLayout
            {
                Margin = new Thickness(5, 0),
                HeightRequest = 55,
                HorizontalOptions = LayoutOptions.Fill,
                Orientation = StackOrientation.Horizontal
            };
            Grid.SetRow(upchargeRow, 1);
            upchargeRow.SetBinding(VisualElement.IsVisibleProperty, "UpchargeRowVisible");
            BarMenuUpcharge1 = AddUpchargeButton(upchargeRow, 1);
            BarMenuUpcharge2 = AddUpchargeButton(upchargeRow, 2);
            BarMenuUpcharge3 = AddUpchargeButton(upchargeRow, 3);
            BarMenuUpcharge4 = AddUpchargeButton(upchargeRow, 4);
            BarMenuUpcharge5 = AddUpchargeButton(upchargeRow, 5);
            BarMenuUpcharge6 = AddUpchargeButton(upchargeRow, 6);
            mainGrid.Children.Add(upchargeRow);

            var barMenuList = new SfListView
            {
                ItemSize = 100,
                SelectionMode = Syncfusion.ListView.XForms.SelectionMode.Multiple,
                LayoutManager = CreateColumnsLayout()
            };
            Grid.SetRow(barMenuList, 2);
            barMenuList.SetBinding(SfListView.ItemsSourceProperty, "BarMenuSelected");
            var barMenuTemplateLoader = new BarMenuItemTemplateLoader { root = this };
            var barMenuTemplate = new DataTemplate(barMenuTemplateLoader.LoadDataTemplate);
            barMenuTemplateLoader.parentValues = new object[] { barMenuTemplate, barMenuList, mainGrid, this };
            barMenuList.ItemTemplate = barMenuTemplate;
            mainGrid.Children.Add(barMenuList);

            grdBarModifiers = new Grid { IsVisible = false };
            Grid.SetRow(grdBarModifiers, 3);
            grdBarModifiers.RowDefinitions.Add(new RowDefinition());
            grdBarModifiers.RowDefinitions.Add(new RowDefinition());

            lvBarModifiers = new SfListView
            {
                HorizontalOptions = LayoutOptions.Fill,
                ItemSize = 100,
                SelectionMode = Syncfusion.ListView.XForms.SelectionMode.Multiple,
                LayoutManager = CreateColumnsLayout()
            };
            Grid.SetRow(lvBarModifiers, 0);
            lvBarModifiers.SetBinding(SfListView.ItemsSourceProperty, "BarModifiersSelected");
            var modifiersTemplateLoader = new BarModifierTemplateLoader { root = this };
            var modifiersTemplate = new DataTemplate(modifiersTemplateLoader.LoadDataTemplate);
            modifiersTemplateLoader.parentValues = new object[] { modifiersTemplate, lvBarModifiers, grdBarModifiers, mainGrid, this };
            lvBarModifiers.ItemTemplate = modifiersTemplate;
            grdBarModifiers.Children.Add(lvBarModifiers);
            mainGrid.Children.Add(grdBarModifiers);

            Content = mainGrid;
        }

        /// <summary>
        /// Appends one button for upcharge slot number and binds it through property names built
        /// from that number. For example, number 3 binds Upcharge3Visible, Upcharge3Text and
        /// Upcharge3Selected, and sends "UPCHARGE3" to GuestCheckButtonCommand. It returns the
        /// colour MultiBinding so the caller can keep it.
        /// </summary>
        private MultiBinding AddUpchargeButton(StackLayout upchargeRow, int number)
        {
            var button = new SfButton
            {
                Margin = new Thickness(3),
                HorizontalOptions = LayoutOptions.FillAndExpand
            };
            button.SetValue(SfButton.PaddingProperty, new Thickness(0));
            button.SetValue(SfButton.BorderColorProperty, Color.White);
            button.SetValue(SfButton.BorderWidthProperty, 1d);
            // OneTime reads the command once, when the binding context arrives, and ignores later
            // changes.
            button.SetBinding(SfButton.CommandProperty, new Binding("GuestCheckButtonCommand", BindingMode.OneTime));
            button.SetValue(SfButton.CommandParameterProperty, "UPCHARGE" + number);
            button.SetValue(SfBorder.CornerRadiusProperty, new Thickness(5));
            button.SetBinding(VisualElement.IsVisibleProperty, "Upcharge" + number + "Visible");
            button.SetBinding(SfButton.TextProperty, "Upcharge" + number + "Text");

            // The resources indexer throws KeyNotFoundException if the converter key is missing
            // from the application resources.
            var colorBinding = new MultiBinding
            {
                Converter = (IMultiValueConverter)Application.Current.Resources["BoolEqualityMultiButtonColorConverter"]
            };
            colorBinding.Bindings.Add(new Binding("Upcharge" + number + "Selected"));
            // A "." path on a string source yields the string itself, so the converter gets the
            // selected flag followed by three constant strings.
            colorBinding.Bindings.Add(new Binding(".", source: "true"));
            colorBinding.Bindings.Add(new Binding(".", source: "DimGray"));
            colorBinding.Bindings.Add(new Binding(".", source: "Red"));
            button.SetBinding(SfButton.BackgroundColorProperty, colorBinding);

            upchargeRow.Children.Add(button);
            return colorBinding;
        }

        /// <summary>
        /// Each call returns a new GridLayout, so each list has its own. Its column count follows
        /// MenuItemsVisibleColumns after the IntGreaterThanZero converter.
        /// </summary>
        private static GridLayout CreateColumnsLayout()
        {
            var columnsLayout = new GridLayout();
            columnsLayout.SetBinding(GridLayout.SpanCountProperty, new Binding(
                "MenuItemsVisibleColumns",
                converter: (IValueConverter)Application.Current.Resources["IntGreaterThanZero"]));
            return columnsLayout;
        }

		/// <summary>
		/// Takes the chosen BarMenu and awaits the view model's modifier lookup for its BarItemId.
		/// </summary>
		Command BarMenuItemsCommand { get; } = new Command<BarMenu>(async (BarMenu BarMenuDetail) =>
		{
			var vm = MobileHelper.GetViewModel<OrderEntryViewModel>();

			await vm.GetBarModifiers(BarMenuDetail.BarItemId, true);
		});

		/// <summary>
		/// A new DataTemplate is built on every read. The loader reads it once per item, so each
		/// item gets its own button wrapped in a ViewCell.
		/// </summary>
		DataTemplate BarMenuItemTemplate => new DataTemplate(() =>
		{
			var btnBarMenuItem = new SfButton
			{
				StyleId = "btnBarMenuItem",
				Margin = new Thickness(5),
				Padding = new Thickness(5),
				BorderColor = Color.White,
				BorderWidth = 1,
				HeightRequest = 100
			};
			btnBarMenuItem.SetBinding(SfButton.BackgroundColorProperty, "dnButtonBackground");
			// The source is the page, so the path reaches the view model's command. The button's
			// own context is the list item.
			btnBarMenuItem.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.BarMenuItemsCommand", source: barMenuView));
			btnBarMenuItem.SetBinding(SfButton.CommandParameterProperty, "BarItemId");
			btnBarMenuItem.SetValue(SfBorder.CornerRadiusProperty, new Thickness(10));
			btnBarMenuItem.SetBinding(SfButton.TextProperty, "ItemName");
			btnBarMenuItem.SetBinding(SfButton.TextColorProperty, "dnButtonForeground");

			return new ViewCell { View = btnBarMenuItem };
		});

		/// <summary>
		/// Unlike the menu item template, this one returns the button itself with no ViewCell
		/// around it.
		/// </summary>
		DataTemplate BarModifierTemplate => new DataTemplate(() =>
		{
			var btnBarModifier = new SfButton
			{
				StyleId = "btnBarModifier",
				Margin = new Thickness(5),
				Padding = new Thickness(0),
				BorderColor = Color.White,
				BorderWidth = 1
			};
			btnBarModifier.SetBinding(SfButton.BackgroundColorProperty, "dnButtonBackground");
			btnBarModifier.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.BarModifiersCommand", source: barMenuView));
			btnBarModifier.SetBinding(SfButton.CommandParameterProperty, "BarOptionalId");
			btnBarModifier.SetValue(SfBorder.CornerRadiusProperty, new Thickness(10));
			btnBarModifier.SetBinding(SfButton.TextProperty, "ItemName");
			btnBarModifier.SetBinding(SfButton.TextColorProperty, "dnButtonForeground");

			return btnBarModifier;
		});
	

        /// <summary>
        /// Loads one bar menu item view for the bar menu list; root is the page that owns the
        /// template, parentValues the template and the views around the list.
        /// </summary>
        private sealed class BarMenuItemTemplateLoader
        {
            public BarMenuPage root;
            public object[] parentValues;

            /// <summary>
            /// Each call builds one item view through the page's template property.
            /// </summary>
            public object LoadDataTemplate() => root.BarMenuItemTemplate.CreateContent();
        }

        /// <summary>
        /// Loads one bar modifier view for the modifiers list, as BarMenuItemTemplateLoader does for the bar menu.
        /// </summary>
        private sealed class BarModifierTemplateLoader
        {
            public BarMenuPage root;
            public object[] parentValues;

            public object LoadDataTemplate() => root.BarModifierTemplate.CreateContent();
        }
    }
}
