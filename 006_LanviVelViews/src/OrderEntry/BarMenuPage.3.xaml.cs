using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using System;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class BarMenuPage : ContentPage
	{
		public BarMenuPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// The view model is fetched on every tap rather than held by the page; true is passed
		/// through to GetBarModifiers unchanged.
		/// </summary>
		Command BarMenuItemsCommand { get; } = new Command<BarMenu>(async (BarMenu BarMenuDetail) =>
		{
			var vm = MobileHelper.GetViewModel<OrderEntryViewModel>();

			await vm.GetBarModifiers(BarMenuDetail.BarItemId, true);
		});

		/// <summary>
		/// The getter builds a new DataTemplate on every access, and the factory runs once per item
		/// it renders.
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
			// Each button's BindingContext is its menu item, so the command is looked up on
			// barMenuView's BindingContext instead.
			btnBarMenuItem.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.BarMenuItemsCommand", source: barMenuView));
			// The bound parameter value is what the command receives when the button is tapped.
			btnBarMenuItem.SetBinding(SfButton.CommandParameterProperty, "BarItemId");
			// A Thickness of 10 gives all four corners the same radius.
			btnBarMenuItem.SetValue(SfBorder.CornerRadiusProperty, new Thickness(10));
			btnBarMenuItem.SetBinding(SfButton.TextProperty, "ItemName");
			btnBarMenuItem.SetBinding(SfButton.TextColorProperty, "dnButtonForeground");

			// Drink buttons are wrapped in a ViewCell, while modifier buttons are returned bare.
			return new ViewCell { View = btnBarMenuItem };
		});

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
	}
}
