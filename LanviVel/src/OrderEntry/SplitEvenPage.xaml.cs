/*
 * Builds the order-entry page bound to the OrderEntryViewModel from the default service container,
 * reporting any construction error to App Center instead of throwing.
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
    public partial class SplitEvenPage : ContentPage
    {
        public SplitEvenPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if the view model is unregistered; the catch then
                // leaves the page without a binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex2)
            {
                Crashes.TrackError(ex2);
            }
        }
    }
}
