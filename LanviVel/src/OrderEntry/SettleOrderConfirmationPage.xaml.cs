/*
 * Builds the confirmation page from compiled XAML and binds it to the order-entry view model from
 * the default container, reporting construction failures instead of throwing.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class SettleOrderConfirmationView : ContentPage
{
    public SettleOrderConfirmationView()
    {
        try
        {
            InitializeComponent();

            BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
        }

        catch (Exception ex)
        {
            // The page is still created after a failure, so a failed lookup leaves it without a
            // binding context.
            Crashes.TrackError(ex);
        }
    }
}
