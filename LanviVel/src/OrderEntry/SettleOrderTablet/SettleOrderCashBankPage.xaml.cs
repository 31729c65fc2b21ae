/*
 * Builds the page and binds it to the OrderEntryViewModel from the default service container, and
 * reports any construction failure to App Center instead of throwing it.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using Microsoft.AppCenter.Crashes;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.SettleOrderTablet;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class SettleOrderCashBankPage : ContentPage
{
    public SettleOrderCashBankPage()
    {
        try
        {
            InitializeComponent();
            // GetRequiredService throws if the view model isn't registered, so this assignment is
            // then skipped and the catch below reports the error.
            BindingContext =
                CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default
                    .GetRequiredService<
                        OrderEntryViewModel>();
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }
    }
}
