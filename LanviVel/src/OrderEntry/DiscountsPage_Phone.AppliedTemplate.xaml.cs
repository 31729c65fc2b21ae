/*
 * Builds, in code, the visual tree for one applied discount and returns it as an object. A rounded
 * gray border holds a grid of three rows and three columns. Three small bold labels show the
 * discount name, amount and items-per-order text, each bound by property name to whatever binding
 * context the border later receives. A red button fills the right column across all three rows.
 * Its command comes from the binding context of the page element named discountsView, and its
 * parameter comes from the discount's own CurrentDiscountGuid.
 */
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry
{
	public partial class DiscountsPage_Phone : ContentPage
	{
		/// <summary>
		/// Each call creates new, unshared controls, so every item gets its own tree.
		/// </summary>
		private object LoadDataTemplate()
		{
			var rootBorder = new SfBorder();
			rootBorder.SetValue(View.MarginProperty, new Thickness(0, 5));
			rootBorder.SetValue(Xamarin.Forms.Layout.PaddingProperty, new Thickness(10));
			rootBorder.SetValue(SfBorder.BackgroundColorProperty, Color.DimGray);
			rootBorder.SetValue(SfBorder.BorderColorProperty, Color.White);
			rootBorder.SetValue(SfBorder.BorderThicknessProperty, new Thickness(1));
			rootBorder.SetValue(SfBorder.CornerRadiusProperty, new Thickness(12));

			// Row 0 takes the leftover height, so the two auto-sized text rows sit at the bottom
			// of the card.
			var rootGrid = new Grid();
			rootGrid.RowDefinitions.Add(new RowDefinition());
			rootGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
			rootGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
			// The 5* and 4* columns split whatever width the fixed 55-unit column leaves. For
			// example, 225 units of remaining width gives columns of 125 and 100.
			rootGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(5, GridUnitType.Star) });
			rootGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(4, GridUnitType.Star) });
			rootGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(55) });

			// The size is looked up once, so all three text labels share the same platform size.
			double microFontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label));

			var nameLabel = new Label();
			Grid.SetRow(nameLabel, 1);
			nameLabel.SetValue(View.MarginProperty, new Thickness(10, 0, 0, 0));
			nameLabel.SetValue(Label.FontAttributesProperty, FontAttributes.Bold);
			nameLabel.SetValue(Label.FontSizeProperty, microFontSize);
			nameLabel.SetBinding(Label.TextProperty, "DiscountName");
			nameLabel.SetValue(Label.TextColorProperty, Color.White);
			rootGrid.Children.Add(nameLabel);

			var amountLabel = new Label();
			Grid.SetRow(amountLabel, 1);
			Grid.SetColumn(amountLabel, 1);
			amountLabel.SetValue(Label.FontAttributesProperty, FontAttributes.Bold);
			amountLabel.SetValue(Label.FontSizeProperty, microFontSize);
			amountLabel.SetBinding(Label.TextProperty, "DiscountCalculationAmountDescription");
			amountLabel.SetValue(Label.TextColorProperty, Color.White);
			rootGrid.Children.Add(amountLabel);

			// The label spans all three columns so its text is centered across the whole card. The
			// button, added later, covers its right part.
			var itemsPerOrderLabel = new Label();
			Grid.SetRow(itemsPerOrderLabel, 2);
			Grid.SetColumnSpan(itemsPerOrderLabel, 3);
			itemsPerOrderLabel.SetValue(Label.FontAttributesProperty, FontAttributes.Bold);
			itemsPerOrderLabel.SetValue(Label.FontSizeProperty, microFontSize);
			itemsPerOrderLabel.SetValue(Label.HorizontalTextAlignmentProperty, TextAlignment.Center);
			itemsPerOrderLabel.SetBinding(Label.TextProperty, "DiscountItemsPerOrderDescription");
			itemsPerOrderLabel.SetValue(Label.TextColorProperty, Color.White);
			itemsPerOrderLabel.SetValue(Label.VerticalTextAlignmentProperty, TextAlignment.End);
			rootGrid.Children.Add(itemsPerOrderLabel);

			var removeButton = new SfButton();
			Grid.SetRowSpan(removeButton, 3);
			Grid.SetColumn(removeButton, 2);
			removeButton.SetValue(SfButton.PaddingProperty, new Thickness(5));
			removeButton.SetValue(SfButton.BackgroundColorProperty, Color.Red);
			removeButton.SetValue(SfButton.BorderColorProperty, Color.White);
			removeButton.SetValue(SfButton.BorderWidthProperty, 1d);
			// The command comes from the named page element rather than the item. FindByName runs
			// only once, when this method executes.
			removeButton.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.DiscountRemoveCommand", source: FindByName("discountsView")));
			// This path resolves against the discount item, so the command receives the GUID of
			// the card that was tapped.
			removeButton.SetBinding(SfButton.CommandParameterProperty, "CurrentDiscountGuid");
			removeButton.SetValue(SfBorder.CornerRadiusProperty, new Thickness(12));

			var removeIconLabel = new Label();
			// A dynamic resource lets the icon font follow the FontAwesomeRegular entry in the
			// resource dictionary.
			removeIconLabel.SetDynamicResource(Label.FontFamilyProperty, "FontAwesomeRegular");
			removeIconLabel.SetValue(Label.FontSizeProperty, 20d);
			removeIconLabel.SetValue(Label.HorizontalTextAlignmentProperty, TextAlignment.Center);
			removeIconLabel.SetValue(Label.TextProperty, "\uF00D");
			removeIconLabel.SetValue(Label.TextColorProperty, Color.White);
			removeIconLabel.SetValue(Label.VerticalTextAlignmentProperty, TextAlignment.Center);
			removeButton.SetValue(SfButton.ContentProperty, removeIconLabel);
			rootGrid.Children.Add(removeButton);

			// The grid becomes the border's only child, and the border is the root that is
			// returned.
			rootBorder.SetValue(ContentView.ContentProperty, rootGrid);
			return rootBorder;
		}
	}
}
