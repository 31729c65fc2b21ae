/*
 * Builds, in code, the view for one address in a list: an SfButton that shows the item's Street
 * and takes its command and background colour from bindings. LoadDataTemplate finds the page and a
 * colour converter through parentValues, so that field must be set before it is called.
 * FindResource searches those views nearest first and then the application's resources.
 */
using System.Linq;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using Xamarin.Forms;
using Xamarin.Forms.Internals;

namespace LanviVel.Views.CustomerInfo
{
    public partial class CustomerInfoFieldsPage_Phone : ContentPage
    {
        private sealed partial class AddressButtonTemplate
        {
            /// <summary>The template and the views around the list that it is used in, nearest first.</summary>
            internal object[] parentValues;

            internal object LoadDataTemplate()
            {
                // The page is the source for the bindings that reach its BindingContext, because
                // the button's own binding context is the list item.
                var page = parentValues.OfType<CustomerInfoFieldsPage_Phone>().FirstOrDefault();

                var button = new SfButton();
                var mbDeliveryZone = new MultiBinding();

                // The name scope on the button registers the multi-binding as mbDeliveryZone, so
                // it can be found by that name.
                var scope = new NameScope();
                NameScope.SetNameScope(button, scope);
                ((INameScope)scope).RegisterName("mbDeliveryZone", mbDeliveryZone);

                button.SetValue(SfButton.PaddingProperty, new Thickness(5, 0));
                button.SetBinding(
                    SfButton.CommandProperty,
                    new Binding("BindingContext.CustomerDetailSelectedCommand", source: page)
                );
                // Bindings without a source, like this one, read from the list item the button is
                // bound to.
                button.SetBinding(SfButton.CommandParameterProperty, new Binding("CustomerDetailsId"));
                button.SetValue(SfBorder.CornerRadiusProperty, new Thickness(12));
                button.SetValue(VisualElement.WidthRequestProperty, 150d);

                // When the key is not found, FindResource returns null and the cast leaves the
                // converter null.
                mbDeliveryZone.Converter = (IMultiValueConverter)FindResource("IntEqualityMultiButtonColorConverter");
                mbDeliveryZone.Bindings.Add(
                    new Binding("BindingContext.SelectedCustomerDetail.CustomerDetailsId", source: page)
                );
                mbDeliveryZone.Bindings.Add(new Binding("CustomerDetailsId"));
                // The converter gets four values in this order: the selected detail's id, this
                // item's id, "DimGray" and "Red".
                mbDeliveryZone.Bindings.Add(new Binding(".", source: "DimGray"));
                mbDeliveryZone.Bindings.Add(new Binding(".", source: "Red"));
                button.SetBinding(SfButton.BackgroundColorProperty, mbDeliveryZone);

                var label = new Label
                {
                    FontAttributes = FontAttributes.Bold,
                    FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                    HorizontalTextAlignment = TextAlignment.Center,
                    TextColor = Color.LightGray,
                    VerticalOptions = LayoutOptions.Center,
                    VerticalTextAlignment = TextAlignment.Center,
                };
                label.SetBinding(Label.TextProperty, new Binding("Street"));

                button.SetValue(SfButton.ContentProperty, label);
                return button;
            }

            private object FindResource(string key)
            {
                // Because parentValues is nearest first, a key defined closer to the list wins
                // over the same key further out.
                foreach (var element in parentValues.OfType<VisualElement>())
                {
                    if (element.Resources != null && element.Resources.TryGetValue(key, out var value))
                    {
                        return value;
                    }
                }

                if (Application.Current?.Resources != null
                    && Application.Current.Resources.TryGetValue(key, out var appValue))
                {
                    return appValue;
                }

                return null;
            }
        }
    }
}
