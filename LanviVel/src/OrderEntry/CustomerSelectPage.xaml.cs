/*
 * Builds the customer-selection page from its compiled XAML and binds it to the
 * OrderEntryViewModel from the default service container, reporting construction errors to App
 * Center rather than throwing them.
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
    public partial class CustomerSelectPage : ContentPage
    {
        public CustomerSelectPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if the view model is unregistered; that exception
                // lands in the catch.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception exc)
            {
                // The error is swallowed, so the page is still created, possibly with no binding
                // context.
                Crashes.TrackError(exc);
            }
        }
    }
}
