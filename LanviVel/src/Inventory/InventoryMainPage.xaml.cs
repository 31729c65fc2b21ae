/*
 * Loads the page's compiled layout and binds it to an inventory view model from the default
 * service container, reporting any failure to App Center instead of throwing.
 */
using System;
using NormeVia.ViewModels.Inventory;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Inventory
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class InventoryMainPage : ContentPage
	{
		public InventoryMainPage()
		{
			try
			{
				InitializeComponent();

				BindingContext = Ioc.Default.GetRequiredService<InventoryMainPageViewModel>();
			}
			catch (Exception e)
			{
				// The exception is not rethrown, so the page is still created, possibly without
				// its binding context.
				Crashes.TrackError(e);
			}
		}
	}
}
