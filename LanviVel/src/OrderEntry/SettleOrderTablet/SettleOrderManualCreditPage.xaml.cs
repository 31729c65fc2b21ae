/*
 * Builds the page's XAML and binds it to the OrderEntryViewModel from the default service
 * container, reporting any construction failure to App Center.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using Microsoft.AppCenter.Crashes;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using static CommunityToolkit.Mvvm.DependencyInjection.Ioc;

namespace LanviVel.Views.OrderEntry.SettleOrderTablet
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class SettleOrderManualCreditPage : ContentPage
	{
		public SettleOrderManualCreditPage()
		{
			try
			{
				InitializeComponent();
				// GetRequiredService throws if the view model is not registered, so the page is
				// left with no binding context.
				this.BindingContext = Default.GetRequiredService<OrderEntryViewModel>();
            }
			catch (Exception ex)
			{
				// The error is swallowed after reporting, so construction still returns a page.
				Crashes.TrackError(ex);
			}
        }
	}
}
