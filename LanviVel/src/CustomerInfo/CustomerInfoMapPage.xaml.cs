using System;
using System.Threading.Tasks;
using CommunityToolkit.Mvvm.DependencyInjection;
using LanviVel.Services;
using Microsoft.AppCenter.Crashes;
using NormeVia;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoMapPage : ContentPage
    {
        public CustomerInfoMapPage()
        {
            InitializeComponent();
            BindingContext = Ioc.Default.GetRequiredService<MapControlViewModel>();
        }

        /// <summary>
        /// What the customer page's MAP and ROUTE ask for (ShowCustomerInfoMapMessage, with no
        /// origin, and ShowCustomerInfoDirectionsMessage): MapControlViewModel asks Google for the
        /// way from the origin (the map alone: from the destination) to the destination, and its
        /// answer draws the map and writes the leg's directions; then this page shows them.
        /// </summary>
        public static async Task Show(string origin, string destination)
        {
            try
            {
                var map = Ioc.Default.GetRequiredService<MapControlViewModel>();
                var settings = map.DeliveryMapSettings;
                // Travel mode, zoom and language as the deliveries' route starts them (GoogleMapsMakeRoute).
                map.StartNewDelivery(false, settings.GoogleMapsTravelMode, "12", "0", settings.Language, false, "", "", 0, 0);
                map.googleDirections.Origin = origin ?? destination;
                map.googleDirections.Destination = destination;
                map.googleDirections.Waypoints = null;
                map.googleDirections.TravelMode = map.TravelMode;
                map.googleDirections.Language = map.Language;
                await map.googleDirections.GetDirections(settings.GoogleMapsGeocodingApiKey);

                var page = PagesFactory.GetPage<CustomerInfoMapPage>();
                // The route's one leg is its last: its directions, broken into lines as the trip ticket breaks them.
                page.lblDirections.Text = origin == null ? "" : map.GetDirectionsBackHome().Replace("^wxyz^", "").Replace("^^^^", "\n");
                await PagesFactory.PushAsync<CustomerInfoMapPage>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }

        private async void FinishedButton_Clicked(object sender, EventArgs e)
        {
            await PagesFactory.PopAsync();
        }
    }
}
