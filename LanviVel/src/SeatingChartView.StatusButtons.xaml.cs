/*
 * Builds the per-item template for the seating chart's table-status buttons. Each rounded button
 * takes its color, text and command parameter from its own item. Its command and its opacity come
 * from the page's view model, reached through the element named "seatingChartView".
 */
using LormeTia;
using NormeVia;
using System;
using System.ComponentModel;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views
{
	public partial class SeatingChartView : ContentPage
	{
		private DataTemplate CreateTableStatusTemplate()
		{
			// DataTemplate calls LoadButtonTemplate once for each item, so every status gets its
			// own Grid and button.
			return new DataTemplate(LoadButtonTemplate);
		}

		private object LoadButtonTemplate()
		{
			// Used as an explicit binding source so that the command and the selection bind to the
			// page's BindingContext instead of the item.
			var seatingChartView = FindByName("seatingChartView");

			var gridTable = new Grid { Margin = new Thickness(5, 0, 0, 0) };
			var tableButton = new Syncfusion.XForms.Buttons.SfButton
			{
				Padding = new Thickness(0),
				BorderColor = Color.White,
				BorderWidth = 2,
				CornerRadius = new Thickness(11),
				FontAttributes = FontAttributes.Bold,
				FontSize = 9,
				TextColor = Color.White
			};

			tableButton.SetBinding(Syncfusion.XForms.Buttons.SfButton.BackgroundColorProperty,
				new Binding("XamarinColor"));
			tableButton.SetBinding(Syncfusion.XForms.Buttons.SfButton.CommandProperty,
				new Binding("BindingContext.TableStatusCommand", source: seatingChartView));
			tableButton.SetBinding(Syncfusion.XForms.Buttons.SfButton.CommandParameterProperty,
				new Binding("TableStatusId"));
			tableButton.SetBinding(Syncfusion.XForms.Buttons.SfButton.TextProperty,
				new Binding("Description"));

			object opacityConverter;
			// Page resources are checked first. If the key is missing there, the application
			// resources are used, and their indexer throws if the key is missing there too.
			if (!Resources.TryGetValue("TableStatusOpacityMultiConverter", out opacityConverter))
				opacityConverter = Application.Current.Resources["TableStatusOpacityMultiConverter"];

			// Opacity is recalculated whenever the selected id or this item's id changes. The
			// converter receives the two values in the order listed.
			tableButton.SetBinding(Syncfusion.XForms.Buttons.SfButton.OpacityProperty,
				new MultiBinding
				{
					Bindings = {
						new Binding ("BindingContext.SelectedTableStatusId", source: seatingChartView),
						new Binding ("TableStatusId")
					},
					Converter = (Xamarin.Forms.IMultiValueConverter)opacityConverter
				});

			gridTable.Children.Add(tableButton);
			return gridTable;
		}
	}
}
