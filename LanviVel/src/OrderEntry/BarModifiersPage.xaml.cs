/*
 * Builds the page from compiled XAML and binds it to an OrderEntryViewModel from the shared
 * service container, reporting construction failures to App Center instead of throwing.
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
    public partial class BarModifiersView : ContentPage
    {
        public BarModifiersView()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if the view model is not registered, and that
                // exception is caught below.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                // The error is recorded and not rethrown, so the page is still created but may
                // lack its binding context.
                Crashes.TrackError(ex);
            }
        }
    }
}
