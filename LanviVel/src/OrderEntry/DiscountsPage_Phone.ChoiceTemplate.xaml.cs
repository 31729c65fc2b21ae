/*
 * Builds the item template for a list of discount choices in code. Each item is a rounded gray
 * button holding three bold, centered white labels for the discount's name, amount description and
 * expiry description. Tapping it runs the view's DiscountAddCommand with the item's DiscountId.
 */
using LormeTia;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry
{
    public partial class DiscountsPage_Phone : ContentPage
    {
        private DataTemplate CreateDiscountItemTemplate()
        {
            // The factory runs once for each item created, so every item gets its own button and
            // labels.
            return new DataTemplate(() =>
            {
                var discountButton = new SfButton
                {
                    Margin = new Thickness(10, 10),
                    Padding = new Thickness(0, 5),
                    BackgroundColor = Color.DimGray,
                    BorderColor = Color.White
                };
                discountButton.SetValue(SfBorder.BorderThicknessProperty, new Thickness(1));
                // The item's BindingContext is a Discount, so the command is looked up on
                // discountsView's BindingContext instead.
                discountButton.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.DiscountAddCommand", source: discountsView));
                discountButton.SetBinding(SfButton.CommandParameterProperty, nameof(Discount.DiscountId));
                discountButton.SetValue(SfBorder.CornerRadiusProperty, new Thickness(12));

                var detailsLayout = new StackLayout();
                detailsLayout.Children.Add(CreateDiscountLabel(nameof(Discount.DiscountName)));
                detailsLayout.Children.Add(CreateDiscountLabel(nameof(Discount.DiscountCalculationAmountDescription)));
                detailsLayout.Children.Add(CreateDiscountLabel(nameof(Discount.DiscountExpiresDescription)));

                discountButton.Content = detailsLayout;
                return discountButton;
            });
        }

        /// <summary>
        /// The path is resolved against the item's BindingContext, here a Discount property name.
        /// </summary>
        private static Label CreateDiscountLabel(string path)
        {
            var label = new Label
            {
                FontAttributes = FontAttributes.Bold,
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center
            };
            label.SetBinding(Label.TextProperty, path);
            label.TextColor = Color.White;
            return label;
        }
    }
}
