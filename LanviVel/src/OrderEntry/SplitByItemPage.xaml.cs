/*
 * Loads the split-by-item page's XAML and binds it to the order-entry view model from the default
 * container, logging construction errors to App Center instead of throwing.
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
    public partial class SplitByItemView : ContentPage
    {

        public SplitByItemView()
        {
            try
            {
                InitializeComponent();
               
                // An unregistered view model throws here, leaving the page without a binding
                // context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();

            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);

            }
        }

    }
}
