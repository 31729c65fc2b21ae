/*
 * Builds the page from its XAML and binds it to the order entry view model from the default
 * service container, reporting construction errors instead of throwing them.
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
    public partial class LoyaltyCardPage : ContentPage
    {
        public LoyaltyCardPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws when the view model is not registered, which lands in
                // the catch below.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception exception)
            {
                // The constructor still returns a page, possibly without a binding context.
                Crashes.TrackError(exception);
            }
        }
    }
}
