/*
 * Builds the discounts page from its compiled XAML and binds it to the order-entry view model from
 * the default service container.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class DiscountsPage : ContentPage
    {
        public DiscountsPage()
        {
            try
            {
                InitializeComponent();
                // This throws if no OrderEntryViewModel is registered, leaving the page without a
                // binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                // The error is logged rather than rethrown, so the page is still created.
                Crashes.TrackError(ex);
            }
        }
    }
}
