/*
 * Builds the page's compiled XAML and binds it to the OrderEntryViewModel from the app-wide
 * service provider, reporting setup failures to App Center rather than throwing.
 */
using System;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;

using NormeVia.ViewModels.OrderEntry;


using Xamarin.Forms;
using Xamarin.Forms.Xaml;



namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CompOrderConfirmationView : ContentPage
    {
        public CompOrderConfirmationView()
        {
            try
            {
                InitializeComponent();
                // Throws if the view model is not registered.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception Ex)
            {
                // The error is swallowed, so the page can still appear, possibly unbound.
                Crashes.TrackError(Ex);
            }
          
        }
    }
}
