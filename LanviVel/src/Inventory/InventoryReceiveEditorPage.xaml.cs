/*
 * Builds the inventory receive page by loading its XAML and binding it to a view model from the
 * default Ioc container, reporting any startup failure to App Center instead of throwing.
 */
using System;
using NormeVia.ViewModels.Inventory;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Inventory
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class InventoryReceiveEditorPage : ContentPage
    {
        public InventoryReceiveEditorPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if the view model isn't registered, and that exception
                // is caught below.
                BindingContext = Ioc.Default.GetRequiredService<InventoryReceivePageViewModel>();
            }
            catch (Exception e)
            {
                // The error is reported and swallowed, so the page can still appear without a
                // binding context.
                Crashes.TrackError(e);
            }
        }
    }
}
