/*
 * Builds the compiled retail order-entry page, binds it to an OrderEntryViewModel from the default
 * service container, and reports construction errors instead of throwing them.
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
    public partial class RetailView : ContentPage
    {
        public RetailView()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws when no OrderEntryViewModel is registered; the catch
                // below then leaves BindingContext unset.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception e)
            {
                // The error is reported and not rethrown, so the page is still created.
                Crashes.TrackError(e);
            }
        }
    }
}
