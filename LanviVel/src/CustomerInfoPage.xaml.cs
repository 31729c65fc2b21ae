/*
 * Code-behind for a Xamarin.Forms page that binds to a CustomerInfoViewModel from the default Ioc
 * container and forwards a field reset to it. Both steps report exceptions to App Center rather
 * than rethrowing.
 */
using Microsoft.AppCenter.Crashes;
using System;
using NormeVia.ViewModels.CustomerInfo;
using CommunityToolkit.Mvvm.DependencyInjection;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoPage
    {
        public CustomerInfoPage()
        {
            try
            {
                InitializeComponent();
                // If the view model isn't registered, this throws; the page then stays without a
                // binding context.
                BindingContext = Ioc.Default.GetRequiredService<CustomerInfoViewModel>();
            }
            catch (Exception exception)
            {
                Crashes.TrackError(exception);
            }
        }
        
        public void ResetFields()
        {
            try
            {
                // This resolves the view model again instead of reading BindingContext, so it
                // resets the bound instance only if the container returns the same object.
                var customerInfoVM = Ioc.Default.GetRequiredService<CustomerInfoViewModel>();
                customerInfoVM.ResetFields();
            }
            catch (Exception exception)
            {
                Crashes.TrackError(exception);
            }
        }
    }
}
