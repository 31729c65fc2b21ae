/*
 * Loads the split-by-guest page layout and binds it to the order-entry view model from the default
 * service container, reporting construction errors rather than throwing them.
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
    public partial class SplitByGuestPage : ContentPage
    {
        public SplitByGuestPage()
        {
            try
            {
                InitializeComponent();
                
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception e)
            {
                // If layout loading or view model lookup fails, the page still opens, but without
                // a binding context.
                Crashes.TrackError(e);
            }
        }
    }
}
