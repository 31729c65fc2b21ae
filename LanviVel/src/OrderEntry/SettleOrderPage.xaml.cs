/*
 * Loads the compiled XAML layout and binds the page to the OrderEntryViewModel from the default
 * IoC container, reporting any construction failure to App Center instead of letting it escape.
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
    public partial class SettleOrderPage : ContentPage
    {
        public SettleOrderPage()
        {
            try
            {
                InitializeComponent();
                // Throws if no OrderEntryViewModel is registered, and the page then stays without
                // a binding context.
                this.BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception exception)
            {
                Crashes.TrackError(exception);
            }
        }
    }
}
