/*
 * Loads the page's compiled XAML and binds it to the order-entry view model from the default
 * service container, reporting any failure instead of throwing.
 */
using Microsoft.AppCenter.Crashes;
using CommunityToolkit.Mvvm.DependencyInjection;
using NormeVia.ViewModels.OrderEntry;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class CombineOrdersPage : ContentPage
	{
		public CombineOrdersPage()
		{
			try
			{
			InitializeComponent();
			BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
			}
			catch (Exception e)
			{
				// The error is only reported, so the page is still created, without a binding
				// context if either step above threw.
				Crashes.TrackError(e);
			}
		}		
	}
}
