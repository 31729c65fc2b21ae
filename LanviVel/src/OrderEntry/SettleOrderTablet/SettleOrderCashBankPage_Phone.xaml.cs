/*
 * Loads the compiled XAML for a phone settle-order page and binds it to the OrderEntryViewModel
 * from the default service container.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.SettleOrderTablet;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class SettleOrderCashBankPage_Phone : ContentPage
{
    public SettleOrderCashBankPage_Phone()
	{
		try
		{
			InitializeComponent();

			BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
		}
		catch (Exception ex)
		{
			// Failures are logged, not rethrown, so the page is still created, possibly without a
			// binding context.
			Crashes.TrackError(ex);
		}

	}
}
