/*
 * Phone page that builds its compiled XAML and binds to an order-entry view model taken from the
 * default service container.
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
    public partial class MenuCategoriesPage_Phone : ContentPage
    {
        public MenuCategoriesPage_Phone()
        {
            try
            {
                InitializeComponent();

                // GetRequiredService throws if the view model isn't registered, leaving the page
                // without a binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                // Errors are reported, not rethrown, so the page is still created.
                Crashes.TrackError(ex);
            }
        }
    }
}
