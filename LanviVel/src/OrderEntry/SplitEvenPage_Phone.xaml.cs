/*
 * Builds the phone split-even page from its XAML and binds it to the OrderEntryViewModel from the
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
    public partial class SplitEvenPage_Phone : ContentPage
    {
        public SplitEvenPage_Phone()
        {
            try
            {
                InitializeComponent();
                this.BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                // The error is reported instead of rethrown, so a failed InitializeComponent or
                // missing service leaves the page without a binding context.
                Crashes.TrackError(ex);
            }
        }
    }
}
