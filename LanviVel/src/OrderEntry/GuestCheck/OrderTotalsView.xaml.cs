/*
 * Builds the order totals panel in code: a bordered two-column grid with the rounded order total
 * on the left and captioned delivery, gratuity, surcharge, discount, tax and tax-exempt lines
 * stacked on the right. BindDataContext sets the context to OrderTotalsVM once. Plain bindings
 * resolve against the inherited context, while ViewBinding uses the view as its source and reaches
 * the model through "BindingContext.". Every converter is read from application resources by key,
 * so each key must be registered before the constructor runs.
 */
using LanviVel.ViewModels;
using LanviVel.ViewModels.OrderEntry.GuestCheck;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Syncfusion.XForms.Border;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    /// <summary>
    /// Represents the GuestCheck OrderTotals.
    /// </summary>
    /// <seealso cref="Xamarin.Forms.ContentView" />
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrderTotalsView : ContentView
    {
        /// <summary>
        /// Binds the data context.
        /// </summary>
        /// <param name="openCloseCheckViewModel">The openClose check view model.</param>
        public void BindDataContext(OpenCloseCheckViewModel openCloseCheckViewModel)
        {
            // Only the first bound view model is kept; later calls leave an existing context
            // untouched, even when a different check view model is passed. The argument must not
            // be null while the context is empty.
            if (BindingContext == null)
                BindingContext = openCloseCheckViewModel.OrderTotalsVM;
        }

        public OrderTotalsView()
        {
            // Loads the compiled XAML layout; must run before the view's named elements are used.
            InitializeComponent();
        }

		/// <summary>
		/// Holds this instance and serves as the explicit source of every ViewBinding.
		/// </summary>
		private OrderTotalsView orderTotalsView;
		private SfBorder bdOrderTotals;
		private Grid grdTotals;


		/// <summary>
		/// orderTotalsView is assigned first because each ViewBinding call below passes it as the
		/// source.
		/// </summary>
		private void InitializeComponent()
		{
			orderTotalsView = this;

			bdOrderTotals = new SfBorder
			{
				StyleId = "bdOrderTotals",
				Padding = new Thickness(0),
				BorderColor = Color.LightGray,
				BorderWidth = 1,
				CornerRadius = new Thickness(0)
			};
			Grid.SetRow(bdOrderTotals, 4);

			grdTotals = new Grid { StyleId = "grdTotals" };
			grdTotals.ColumnDefinitions.Add(new ColumnDefinition());
			grdTotals.ColumnDefinitions.Add(new ColumnDefinition());

			// Order total
			var orderTotalLabel = new Label
			{
				Margin = new Thickness(10, 0, 0, 0),
				FontAttributes = FontAttributes.Bold,
				HorizontalOptions = LayoutOptions.Center
			};
			orderTotalLabel.SetBinding(VisualElement.IsVisibleProperty, new Binding("OrderTotalVisible"));
			orderTotalLabel.SetBinding(Label.TextProperty, new Binding("CurrentOrderInfo.OrderTotalRounded", converter: (IValueConverter)GetResource("CurrencyConverter")));
			orderTotalLabel.SetBinding(Label.TextColorProperty, new Binding("AppTheme.AppThemeDark"));
			orderTotalLabel.VerticalOptions = LayoutOptions.Center;
			orderTotalLabel.SetBinding(Label.FontSizeProperty, FontSizeBinding("small", "large"));
			grdTotals.Children.Add(orderTotalLabel);

			var detailsStack = new StackLayout
			{
				Margin = new Thickness(5, 0),
				VerticalOptions = LayoutOptions.Center
			};
			Grid.SetColumn(detailsStack, 1);

			// Delivery charge
			var deliveryLabel = new Label
			{
				Margin = new Thickness(5, 0, 0, 0),
				FontAttributes = FontAttributes.Bold,
				HorizontalOptions = LayoutOptions.Start
			};
			deliveryLabel.SetBinding(VisualElement.IsVisibleProperty, ViewBinding("BindingContext.CurrentOrderInfo.DeliveryChargeVisible", IntToBooleanConverter()));
			deliveryLabel.SetBinding(Label.TextColorProperty, new Binding("AppTheme.AppThemeDark"));
			deliveryLabel.SetBinding(Label.TextProperty, CaptionedAmountBinding("BindingContext.CurrentOrderInfo.DeliveryCharge", "BindingContext.TT_DELIVERY"));
			detailsStack.Children.Add(deliveryLabel);

			// Gratuity
			var gratuityGrid = new Grid { HorizontalOptions = LayoutOptions.Start };
			gratuityGrid.SetBinding(VisualElement.IsVisibleProperty, ViewBinding("BindingContext.CurrentOrderInfo.GratuityAmount", IntToBooleanConverter()));
			var gratuityLabel = new Label
			{
				Margin = new Thickness(5, 5, 0, 0),
				FontAttributes = FontAttributes.Bold,
				HorizontalOptions = LayoutOptions.Start
			};
			gratuityLabel.SetBinding(Label.TextColorProperty, new Binding("AppTheme.AppThemeDark"));
			gratuityLabel.SetBinding(Label.FontSizeProperty, FontSizeBinding("micro", "large"));
			gratuityLabel.SetBinding(Label.TextProperty, CaptionedAmountBinding("BindingContext.CurrentOrderInfo.GratuityAmount", "BindingContext.TT_GRATUITY"));
			gratuityGrid.Children.Add(gratuityLabel);
			detailsStack.Children.Add(gratuityGrid);

			// Surcharge
			var surchargeGrid = new Grid { HorizontalOptions = LayoutOptions.Start };
			surchargeGrid.SetBinding(VisualElement.IsVisibleProperty, ViewBinding("BindingContext.CurrentOrderInfo.SurchargeAmount", IntToBooleanConverter()));
			var surchargeLabel = new Label
			{
				Margin = new Thickness(5, 0, 0, 0),
				FontAttributes = FontAttributes.Bold,
				HorizontalOptions = LayoutOptions.Start
			};
			surchargeLabel.SetBinding(Label.TextColorProperty, new Binding("AppTheme.AppThemeDark"));
			surchargeLabel.SetBinding(Label.FontSizeProperty, FontSizeBinding("micro", "large"));
			surchargeLabel.SetBinding(Label.TextProperty, CaptionedAmountBinding("BindingContext.CurrentOrderInfo.SurchargeAmount", "BindingContext.TT_SURCHARGE"));
			surchargeGrid.Children.Add(surchargeLabel);
			detailsStack.Children.Add(surchargeGrid);

			// Discount
			var discountGrid = new Grid { HorizontalOptions = LayoutOptions.Start };
			discountGrid.SetBinding(VisualElement.IsVisibleProperty, ViewBinding("BindingContext.CurrentOrderInfo.Discount", IntToBooleanConverter()));
			var discountLabel = new Label
			{
				Margin = new Thickness(5, 0, 0, 0),
				FontAttributes = FontAttributes.Bold,
				HorizontalOptions = LayoutOptions.Start,
				TextColor = Color.Red
			};
			discountLabel.SetBinding(Label.FontSizeProperty, FontSizeBinding("micro", "large"));
			discountLabel.SetBinding(Label.TextProperty, CaptionedAmountBinding("BindingContext.CurrentOrderInfo.Discount", "BindingContext.TT_DISCOUNT"));
			discountGrid.Children.Add(discountLabel);
			detailsStack.Children.Add(discountGrid);

			// Tax
			var taxLabel = new Label
			{
				Margin = new Thickness(5, 0, 0, 0),
				FontAttributes = FontAttributes.Bold,
				HorizontalOptions = LayoutOptions.Start
			};
			taxLabel.SetBinding(Label.TextColorProperty, new Binding("AppTheme.AppThemeDark"));
			taxLabel.VerticalOptions = LayoutOptions.Center;
			taxLabel.VerticalTextAlignment = TextAlignment.Center;
			taxLabel.SetBinding(Label.FontSizeProperty, FontSizeBinding("micro", "large"));
			taxLabel.SetBinding(VisualElement.IsVisibleProperty, ViewBinding("BindingContext.CurrentOrderInfo.TaxTotal", IntToBooleanConverter()));
			taxLabel.SetBinding(Label.TextProperty, CaptionedAmountBinding("BindingContext.CurrentOrderInfo.TaxTotal", "BindingContext.TT_TAX"));
			detailsStack.Children.Add(taxLabel);

			// Tax exempt
			var taxExemptLabel = new Label
			{
				Margin = new Thickness(5, 0, 0, 0),
				FontAttributes = FontAttributes.Bold,
				HorizontalOptions = LayoutOptions.Start
			};
			Grid.SetColumn(taxExemptLabel, 1);
			taxExemptLabel.SetBinding(VisualElement.IsVisibleProperty, ViewBinding("BindingContext.CurrentOrderInfo.TaxExempt"));
			taxExemptLabel.SetBinding(Label.TextProperty, ViewBinding("BindingContext.TT_TAXEXEMPT"));
			taxExemptLabel.TextColor = Color.Red;
			taxExemptLabel.VerticalOptions = LayoutOptions.Center;
			taxExemptLabel.SetBinding(Label.FontSizeProperty, FontSizeBinding("micro", "Small"));
			detailsStack.Children.Add(taxExemptLabel);

			grdTotals.Children.Add(detailsStack);
			bdOrderTotals.Content = grdTotals;
			Content = bdOrderTotals;
		}

		private static object GetResource(string key)
		{
			// Throws if the key is missing from the app resources, so every converter key used
			// here must be registered there.
			return Application.Current.Resources[key];
		}

		/// <summary>
		/// Looked up on each call, so every visibility binding gets the one instance registered
		/// under this key.
		/// </summary>
		private static IValueConverter IntToBooleanConverter()
		{
			return (IValueConverter)GetResource("IntToBooleanConverter");
		}

		/// <summary>
		/// Binds to this view, so paths start with "BindingContext." and reach the page model
		/// through it. Plain Bindings use the inherited context instead.
		/// </summary>
		private Binding ViewBinding(string path, IValueConverter converter = null)
		{
			return new Binding(path, converter: converter, source: orderTotalsView);
		}

		/// <summary>
		/// Both values are constant sources. The converter receives the phone size first and the
		/// tablet size second.
		/// </summary>
		private static MultiBinding FontSizeBinding(string phoneSize, string tabletSize)
		{
			// The size names reach the converter unchanged, so the tax-exempt label's ("micro",
			// "Small") keeps its capital S.
			return new MultiBinding
			{
				Converter = (IMultiValueConverter)GetResource("FontSizeIdiomConverter"),
				Bindings =
				{
					new Binding(".", source: phoneSize),
					new Binding(".", source: tabletSize)
				}
			};
		}

		/// <summary>
		/// The converter receives the amount first and the caption second.
		/// </summary>
		private MultiBinding CaptionedAmountBinding(string amountPath, string captionPath)
		{
			// Both parts go through ViewBinding, so both paths must start with "BindingContext.".
			// The tax label, for example, passes its TaxTotal amount and its TT_TAX caption.
			return new MultiBinding
			{
				Converter = (IMultiValueConverter)GetResource("DoubleToCurrencyWithCaptionConverter"),
				Bindings =
				{
					ViewBinding(amountPath),
					ViewBinding(captionPath)
				}
			};
		}
	
    }
}
