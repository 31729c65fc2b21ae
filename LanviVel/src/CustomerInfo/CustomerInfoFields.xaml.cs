/*
 * Shows and edits customer information in a page bound to a CustomerInfoViewModel resolved from
 * the Ioc.Default container. Buttons for customer details are built in code: each one binds its
 * command and background colour to that view model through the page. Leaving the page resets some
 * view model state. Exceptions in the constructor and lifecycle methods are reported to App Center
 * rather than rethrown.
 */
using System.Linq;
using NormeVia.ViewModels.CustomerInfo;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using System;
using Syncfusion.XForms.Buttons;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.CommunityToolkit.UI.Views;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoFieldsPage : ContentPage
    {
        /// <summary>
        /// If the view model is not registered, GetRequiredService throws; the error is caught and
        /// reported, so the page can exist without a BindingContext.
        /// </summary>
        public CustomerInfoFieldsPage()
        {
            try
            {
                InitializeComponent();

                BindingContext = Ioc.Default.GetRequiredService<CustomerInfoViewModel>();
            }
            catch (System.Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }


        private void ScrollDeliveryZones()
        {
            try
            {
                var vm = Ioc.Default.GetRequiredService<CustomerInfoViewModel>();

                // FirstOrDefault yields null when no zone has the selected customer's zone id; a
                // null SelectedCustomerDetail throws and is reported instead.
                var SelectedDeliveryZone = vm.DeliveryZonesList.Where(x => x.DeliveryZoneId == vm.SelectedCustomerDetail.DeliveryZoneId).FirstOrDefault();
            }
            catch (System.Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }

        /// <summary>
        /// Hides the input fields and empties the phone text on the view model resolved from the
        /// container.
        /// </summary>
        protected override void OnDisappearing()
        {
            try
            {
                var vm = Ioc.Default.GetRequiredService<CustomerInfoViewModel>();

                vm.InputFieldsVisible = false;

                vm.PhoneNumberText = "";
            }
            catch (System.Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }

    private DataTemplate CreateCustomerDetailTemplate()
    {
        return new DataTemplate(() => CreateCustomerDetailButton());
    }

    private View CreateCustomerDetailButton()
    {
        // The converter receives, in order, the selected detail id, this item's id, and the two
        // colour names "Red" and "DimGray".
        var mbDeliveryZone = new MultiBinding
        {
            Converter = (IMultiValueConverter)GetResource("IntEqualityMultiButtonColorConverter")
        };
        // Using the page as source reads the id from the view model rather than from the item.
        mbDeliveryZone.Bindings.Add(new Binding("BindingContext.SelectedCustomerDetail.CustomerDetailsId", source: this));
        mbDeliveryZone.Bindings.Add(new Binding("CustomerDetailsId"));
        mbDeliveryZone.Bindings.Add(new Binding(".", source: "Red"));
        mbDeliveryZone.Bindings.Add(new Binding(".", source: "DimGray"));

        var streetLabel = new Label
        {
            FontAttributes = FontAttributes.Bold,
            HorizontalTextAlignment = TextAlignment.Center,
            TextColor = Color.LightGray,
            VerticalOptions = LayoutOptions.Center,
            VerticalTextAlignment = TextAlignment.Center
        };
        streetLabel.SetBinding(Label.TextProperty, "Street");

        var button = new SfButton
        {
            WidthRequest = 150d
        };
        Grid.SetColumn(button, 2);
        button.SetValue(SfButton.PaddingProperty, new Thickness(5d));
        button.SetValue(SfButton.CornerRadiusProperty, new Thickness(12d));
        button.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.CustomerDetailSelectedCommand", source: this));
        // The command comes from the view model, but its parameter is the id of this item.
        button.SetBinding(SfButton.CommandParameterProperty, "CustomerDetailsId");
        button.SetBinding(SfButton.BackgroundColorProperty, mbDeliveryZone);
        button.SetValue(SfButton.ContentProperty, streetLabel);
        return button;
    }

    /// <summary>
    /// Page resources are searched first; failing that, the application dictionary's indexer is
    /// used, which throws when the key is absent.
    /// </summary>
    private object GetResource(string key)
    {
        if (Resources != null && Resources.TryGetValue(key, out var value))
        {
            return value;
        }

        return Application.Current?.Resources[key];
    }
    }
}
