using System.Linq;
using NormeVia.ViewModels.CustomerInfo;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoFieldsPage : ContentPage
    {
        /// <summary>
        /// The page uses the same CustomerInfoViewModel instance that other customer-info views
        /// resolve from the container, so changes made here show up there too.
        /// </summary>
        public CustomerInfoFieldsPage()
        {
            try
            {
                InitializeComponent();

                var vm = Ioc.Default.GetRequiredService<CustomerInfoViewModel>();

                BindingContext = vm;
            }
            catch (System.Exception ex)
            {
                // Failures in XAML loading or view-model lookup are reported and swallowed, so the
                // page can still open without a BindingContext.
                Crashes.TrackError(ex);
            }
        }


        private void ScrollDeliveryZones()
        {
            try
            {
                var vm = Ioc.Default.GetRequiredService<CustomerInfoViewModel>();

                var SelectedDeliveryZone = vm.DeliveryZonesList.Where(x => x.DeliveryZoneId == vm.SelectedCustomerDetail.DeliveryZoneId).FirstOrDefault();
            }
            catch (System.Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }

        /// <summary>
        /// Leaving the page collapses the input fields and empties the phone search text on the
        /// shared view model, so the next screen to use it starts from that state.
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
    }
}
