/*
 * Loads the phone settle-order page's XAML and binds it to the container's order-entry view model,
 * logging any construction error to App Center rather than throwing.
 */
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SettleOrderPage_Phone : ContentPage
    {
        public SettleOrderPage_Phone()
        {
            try
            {
                InitializeComponent();
                // Throws if no view model is registered, leaving the page without a binding
                // context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
