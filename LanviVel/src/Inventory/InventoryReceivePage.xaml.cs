/*
 * Builds the inventory receive page from its compiled XAML and takes its view model from the
 * shared service container, reporting any failure to App Center rather than throwing it.
 */
using NormeVia.ViewModels.Inventory;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Inventory
{

    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class InventoryReceivePage : ContentPage
    {
        public InventoryReceivePage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if no InventoryReceivePageViewModel is registered; the
                // catch then records it and the page keeps no binding context.
                BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<InventoryReceivePageViewModel>();
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
            }
        }
    }

}
