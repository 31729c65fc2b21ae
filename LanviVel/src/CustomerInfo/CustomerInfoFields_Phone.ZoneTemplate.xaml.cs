/*
 * Builds the item template for a list of delivery zones on the phone customer-info page, with one
 * button per zone that shows its description. Each button sends its zone id to the page view
 * model's selection command. Its background color comes from a multi-value converter that is
 * looked up by key and given both the customer's current zone id and the button's own zone id.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using NormeVia.ViewModels.CustomerInfo;
using LormeTia;

namespace LanviVel.Views.CustomerInfo
{
    public partial class CustomerInfoFieldsPage_Phone : ContentPage
    {
        private DataTemplate CreateDeliveryZoneTemplate()
        {
            // The factory runs once per item, so each zone gets its own button, with that zone as
            // its binding context.
            return new DataTemplate(() =>
            {
                var deliveryZoneButton = new SfButton();
                deliveryZoneButton.Margin = new Thickness(5);
                deliveryZoneButton.SetValue(SfButton.PaddingProperty, new Thickness(5, 0));
                // The binding source is the page, so the path reaches the page's view model rather
                // than the zone item.
                deliveryZoneButton.SetBinding(SfButton.CommandProperty,
                    new Binding("BindingContext.DeliveryZoneSelectedCommand", source: this));
                deliveryZoneButton.SetBinding(SfButton.CommandParameterProperty,
                    new Binding(nameof(DeliveryZone.DeliveryZoneId)));
                deliveryZoneButton.SetValue(SfBorder.CornerRadiusProperty, new Thickness(12));

                // The converter receives four values in this order: the selected customer's zone
                // id, this zone's id, and then the constant strings DimGray and Red.
                var mbDeliveryZone = new MultiBinding();
                mbDeliveryZone.Converter = FindMultiValueConverter("IntEqualityMultiButtonColorConverter");
                mbDeliveryZone.Bindings.Add(new Binding("BindingContext.SelectedCustomerDetail.DeliveryZoneId", source: this));
                mbDeliveryZone.Bindings.Add(new Binding(nameof(DeliveryZone.DeliveryZoneId)));
                mbDeliveryZone.Bindings.Add(new Binding(".", source: "DimGray"));
                mbDeliveryZone.Bindings.Add(new Binding(".", source: "Red"));
                deliveryZoneButton.SetBinding(SfButton.BackgroundColorProperty, mbDeliveryZone);

                var zoneLabel = new Label
                {
                    FontAttributes = FontAttributes.Bold,
                    FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                    HorizontalTextAlignment = TextAlignment.Center,
                    TextColor = Color.LightGray,
                    VerticalOptions = LayoutOptions.Center,
                    VerticalTextAlignment = TextAlignment.Center
                };
                zoneLabel.SetBinding(Label.TextProperty, new Binding(nameof(DeliveryZone.ZoneDescription)));

                deliveryZoneButton.SetValue(SfButton.ContentProperty, zoneLabel);
                return deliveryZoneButton;
            });
        }

        private IMultiValueConverter FindMultiValueConverter(string key)
        {
            object converter;
            // Page resources are searched first, and application resources only when the key is
            // not found on the page.
            if (!Resources.TryGetValue(key, out converter) && Application.Current != null)
            {
                Application.Current.Resources.TryGetValue(key, out converter);
            }
            // Returns null when the key is found nowhere or holds a value of another type.
            return converter as IMultiValueConverter;
        }
    }
}
