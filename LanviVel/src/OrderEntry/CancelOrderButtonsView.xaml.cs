/*
 * Builds the page from compiled XAML and binds it to the order-entry view model from the default
 * service container, sending any construction error to App Center instead of throwing.
 */
using System;
using CommunityToolkit.Mvvm.DependencyInjection;
using NormeVia.ViewModels.OrderEntry;


using Microsoft.AppCenter.Crashes;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;


namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CancelOrderButtonsView : ContentPage
    {
        public CancelOrderButtonsView()
        {
            try
            {
                InitializeComponent();

                // GetRequiredService throws if the view model is not registered, so the page is
                // left with no binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            
            catch (Exception ex)

            {
                // The exception is not rethrown, so the constructor still returns a page, which
                // may be only partly built.
                Crashes.TrackError(ex);

            }

        }

    }
}
