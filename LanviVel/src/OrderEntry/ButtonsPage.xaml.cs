/*
 * Builds a compiled-XAML page that binds to the order-entry view model from the default service
 * container, and reports construction errors to App Center instead of throwing them.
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
    public partial class ButtonsPage : ContentPage
    { 
        public ButtonsPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if the view model isn't registered, so the assignment
                // is skipped and the catch handles it.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                // The error is logged and swallowed, so callers still get a page even if it is
                // only partly initialized.
                Crashes.TrackError(ex);
            }
        }
    }
}
