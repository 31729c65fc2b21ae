/*
 * Builds a XAML page bound to an OrderEntryViewModel from the default IoC container, and reports
 * construction failures to App Center instead of throwing them.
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
    public partial class ReturnToInventoryView : ContentPage
    {
        public ReturnToInventoryView()
        {
            try
            {
                InitializeComponent();
                // If resolution throws, the constructor still returns, leaving the page without a
                // binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
