/*
 * Phone page that builds its XAML, then binds to the OrderEntryViewModel from the shared service
 * container; any failure is reported to App Center rather than thrown.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.SettleOrderTablet
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class SettleOrderManualCreditPage_Phone : ContentPage
	{
		public SettleOrderManualCreditPage_Phone()
		{
			try
			{
				InitializeComponent();
	            // GetRequiredService throws if the view model is not registered, so the page would
	            // then show with no BindingContext.
	            BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<OrderEntryViewModel>();
	        }
			catch(Exception ex)
			{
				Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
	        }
		}
	}
}
