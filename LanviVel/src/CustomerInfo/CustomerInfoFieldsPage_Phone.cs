/*
 * Runs a phone-entry page bound to the customer-info view model resolved from the Ioc container.
 * When a delivery-zones scroll message arrives, the page selects the zone matching the selected
 * customer's zone and scrolls to it. Leaving the page hides the input fields and clears the phone
 * text. Exceptions are reported to App Center instead of being thrown.
 */
using System;
using System.Linq;
using CommunityToolkit.Mvvm.DependencyInjection;
using CommunityToolkit.Mvvm.Messaging;
using Microsoft.Extensions.DependencyInjection;
using Syncfusion.ListView.XForms;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class CustomerInfoFieldsPage_Phone : ContentPage
{
    public CustomerInfoFieldsPage_Phone()
    {
        try
        {
            InitializeComponent();
            this.BindingContext = Ioc.Default.GetRequiredService<NormeVia.ViewModels.CustomerInfo.CustomerInfoViewModel>();

            WeakReferenceMessenger.Default.Register<LormeTia.StandardMessages.DeliveryZonesScrollIntoViewMessage>(this, (r, x) =>
            {
                ScrollDeliveryZones();
            });
        }
        catch (Exception ex)
        {
            Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
        }
    }

    private void ScrollDeliveryZones()
    {
        try
        {
            //Get the single highlighted delivery zone
            var vm = Ioc.Default.GetRequiredService<NormeVia.ViewModels.CustomerInfo.CustomerInfoViewModel>();
            // This is the first zone whose id equals the selected customer's zone id, or null if
            // none match.
            var item = vm.DeliveryZonesList.Where(x => x.DeliveryZoneId == vm.SelectedCustomerDetail.DeliveryZoneId).FirstOrDefault();

            //Scroll the highlighted delivery zone into view
            Device.BeginInvokeOnMainThread(() =>
            {
                lvDeliveryZones.SelectedItem = item;

                // The row index is taken from DisplayItems, the items as the list shows them, so
                // the scroll targets the row the user sees.
                var Index = lvDeliveryZones.DataSource.DisplayItems.IndexOf(lvDeliveryZones.SelectedItem);
                // A negative index means the selected item is not among the displayed items, so no
                // scroll happens.
                if (Index >= 0)
                    ((lvDeliveryZones.LayoutManager as GridLayout) as LayoutBase).ScrollToRowIndex(Index, false);
            });

        }
        catch (Exception ex)
        {
            Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
        }
    }

    protected override void OnDisappearing()
    {
        try
        {
            var vm = Ioc.Default.GetRequiredService<NormeVia.ViewModels.CustomerInfo.CustomerInfoViewModel>();

            // Resetting these values means the page next opens with the fields hidden and an empty
            // phone number.
            vm.InputFieldsVisible = false;
            vm.PhoneNumberText = "";
        }
        catch (Exception ex)
        {
            Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
        }
    }
}
