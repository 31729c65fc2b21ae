/*
 * Builds the phone order-entry page from its XAML and binds it to a view model resolved from the
 * service container, reporting construction errors instead of crashing.
 */
using System;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

using NormeVia.ViewModels.OrderEntry;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SplitByGuestPage_Phone : ContentPage
    {
        public SplitByGuestPage_Phone()
        {
            try
            {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                // The page still opens after this, possibly without a binding context.
                Crashes.TrackError(ex);
            }
        }
    }
}
