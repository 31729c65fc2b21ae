/*
 * Builds one row of the orders list as a view tree in code: a root grid whose opacity and tap
 * command are bound against both the row's order and the page's binding context, wrapping a
 * coloured header frame and a two-row details grid of labels. LoadDataTemplate relies on
 * FindResource and FindReference, and both walk parentValues nearest first, so that array must be
 * set before any row is built. FindResource falls back to the application's resources, while
 * FindReference yields null when no name scope knows the name.
 */
using Xamarin.Forms;
using Xamarin.Forms.Internals;

namespace LanviVel.Views.OrdersList
{
	public partial class OrdersListPage
	{
		private sealed partial class OrderItemTemplate
		{
			/// <summary>The template and the views around the list that it is used in, nearest first.</summary>
			internal object[] parentValues;

			/// <summary>
			/// Each call returns a new, independent tree. Unsourced paths such as OrderId resolve
			/// against the row's own binding context, while page-level values come through the
			/// source returned by FindReference.
			/// </summary>
			internal object LoadDataTemplate()
			{
				var rootGrid = new Grid();
				var headerFrame = new Frame();

				// The scope is attached to this row's root, so "bdHeader" is registered per row
				// rather than on the page.
				INameScope nameScope = new NameScope();
				NameScope.SetNameScope(rootGrid, nameScope);
				nameScope.RegisterName("bdHeader", headerFrame);
				if (headerFrame.StyleId == null)
				{
					headerFrame.StyleId = "bdHeader";
				}

				// The converter receives values in the order added, the row's OrderId first and
				// then the page's ActiveOrderId. If the key is in no parent dictionary, the
				// application lookup in FindResource throws, and a resource of another type fails
				// the cast.
				var opacityBinding = new MultiBinding
				{
					Converter = (IMultiValueConverter)FindResource("RecallOrderOpacityConverter")
				};
				opacityBinding.Bindings.Add(new Binding("OrderId"));
				opacityBinding.Bindings.Add(new Binding("BindingContext.ActiveOrderId", source: FindReference("ordersListPage")));
				rootGrid.SetBinding(VisualElement.OpacityProperty, opacityBinding);

				var tapGesture = new TapGestureRecognizer();
				// The command comes from the page's binding context and the parameter from the
				// row, so one page command learns which order was tapped.
				tapGesture.SetBinding(TapGestureRecognizer.CommandProperty, new Binding("BindingContext.ShowOrderActionsCommand", source: FindReference("ordersListPage")));
				tapGesture.SetBinding(TapGestureRecognizer.CommandParameterProperty, new Binding("OrderId"));
				rootGrid.GestureRecognizers.Add(tapGesture);

				var contentGrid = new Grid();
				// The header row is fixed at 40 units and the second row, left at its default star
				// height, takes the remaining space.
				contentGrid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(40) });
				contentGrid.RowDefinitions.Add(new RowDefinition());

				headerFrame.Margin = new Thickness(5);
				headerFrame.Padding = new Thickness(10, 5);
				headerFrame.SetBinding(VisualElement.BackgroundColorProperty, "HeaderStatusBackground");
				headerFrame.CornerRadius = 5f;
				headerFrame.HorizontalOptions = LayoutOptions.Fill;
				headerFrame.VerticalOptions = LayoutOptions.Fill;

				var headerGrid = new Grid();
				headerGrid.ColumnDefinitions.Add(new ColumnDefinition());
				// With widths 1* and 2*, the status label gets one third of the header and the
				// caption two thirds.
				headerGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(2, GridUnitType.Star) });

				var statusLabel = new Label
				{
					FontAttributes = FontAttributes.Bold,
					FontSize = Device.GetNamedSize(NamedSize.Small, typeof(Label)),
					HorizontalTextAlignment = TextAlignment.Start,
					VerticalTextAlignment = TextAlignment.Center
				};
				statusLabel.SetBinding(Label.TextProperty, "HeaderStatusText");
				statusLabel.SetBinding(Label.TextColorProperty, "HeaderStatusForeground");
				headerGrid.Children.Add(statusLabel);

				var captionLabel = new Label
				{
					FontAttributes = FontAttributes.Bold,
					FontSize = Device.GetNamedSize(NamedSize.Small, typeof(Label)),
					HorizontalTextAlignment = TextAlignment.Start,
					VerticalTextAlignment = TextAlignment.Center
				};
				Grid.SetColumn(captionLabel, 1);
				captionLabel.SetBinding(Label.TextProperty, "HeaderCaption");
				captionLabel.SetBinding(Label.TextColorProperty, "HeaderStatusForeground");
				headerGrid.Children.Add(captionLabel);

				headerFrame.Content = headerGrid;
				contentGrid.Children.Add(headerFrame);

				var detailsGrid = new Grid();
				Grid.SetRow(detailsGrid, 1);
				detailsGrid.RowDefinitions.Add(new RowDefinition());
				detailsGrid.RowDefinitions.Add(new RowDefinition());
				// Column 0 has zero width, so the indicator grid spanning both rows takes no
				// space, and columns 1 and 2 split the remaining width equally.
				detailsGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(0) });
				detailsGrid.ColumnDefinitions.Add(new ColumnDefinition());
				detailsGrid.ColumnDefinitions.Add(new ColumnDefinition());

				var indicatorGrid = new Grid();
				Grid.SetRow(indicatorGrid, 0);
				Grid.SetRowSpan(indicatorGrid, 2);
				Grid.SetColumn(indicatorGrid, 0);
				indicatorGrid.RowDefinitions.Add(new RowDefinition());
				indicatorGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
				detailsGrid.Children.Add(indicatorGrid);

				var serverLabel = new Label
				{
					FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
					HorizontalTextAlignment = TextAlignment.Start,
					TextColor = Color.White,
					VerticalOptions = LayoutOptions.Center
				};
				Grid.SetRow(serverLabel, 0);
				Grid.SetColumn(serverLabel, 1);
				serverLabel.SetBinding(Label.TextProperty, "ServerName");
				detailsGrid.Children.Add(serverLabel);

				var orderInfoLabel = new Label
				{
					FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
					HorizontalTextAlignment = TextAlignment.Start,
					TextColor = Color.White,
					VerticalOptions = LayoutOptions.Center
				};
				Grid.SetRow(orderInfoLabel, 0);
				Grid.SetColumn(orderInfoLabel, 2);
				orderInfoLabel.SetBinding(Label.TextProperty, "OrderInfoRow1Column1");
				detailsGrid.Children.Add(orderInfoLabel);

				// Second-row labels are kept to one line with NoWrap, while the first-row labels
				// keep the default line breaking.
				var timeStartedLabel = new Label
				{
					FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
					HorizontalTextAlignment = TextAlignment.Start,
					LineBreakMode = LineBreakMode.NoWrap,
					TextColor = Color.White,
					VerticalOptions = LayoutOptions.Center
				};
				Grid.SetRow(timeStartedLabel, 1);
				Grid.SetColumn(timeStartedLabel, 1);
				timeStartedLabel.SetBinding(Label.TextProperty, "TimeStarted");
				detailsGrid.Children.Add(timeStartedLabel);

				var additionalInfoLabel = new Label
				{
					FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
					HorizontalTextAlignment = TextAlignment.Start,
					LineBreakMode = LineBreakMode.NoWrap,
					TextColor = Color.White,
					VerticalOptions = LayoutOptions.Center
				};
				Grid.SetRow(additionalInfoLabel, 1);
				Grid.SetColumn(additionalInfoLabel, 2);
				additionalInfoLabel.SetBinding(Label.TextProperty, "AdditionalInfo");
				detailsGrid.Children.Add(additionalInfoLabel);

				contentGrid.Children.Add(detailsGrid);
				rootGrid.Children.Add(contentGrid);
				return rootGrid;
			}

			/// <summary>
			/// The first dictionary holding the key wins, so a nearer view's resource shadows the
			/// same key further out; entries that are not visual elements are skipped.
			/// </summary>
			private object FindResource(string key)
			{
				foreach (object parent in parentValues)
				{
					if (parent is VisualElement element && element.Resources.TryGetValue(key, out object value))
					{
						return value;
					}
				}
				return Application.Current.Resources[key];
			}

			/// <summary>
			/// Only parents carrying a name scope are searched, and the first non-null match is
			/// returned; bindings given a null result here have no explicit source.
			/// </summary>
			private object FindReference(string name)
			{
				foreach (object parent in parentValues)
				{
					if (parent is BindableObject bindable && NameScope.GetNameScope(bindable) is INameScope scope)
					{
						object found = scope.FindByName(name);
						if (found != null)
						{
							return found;
						}
					}
				}
				return null;
			}
		}
	}
}
