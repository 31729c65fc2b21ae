/*
 * Builds a compiled-XAML page and binds it to an OrderEntryViewModel taken from the default IoC
 * container.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class TransferView : ContentPage
{
	public TransferView()
	{
		// If setup or resolution fails, the error goes to App Center and the page stays without a
		// BindingContext.
		try
		{
			InitializeComponent();

			BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
		}
		catch (Exception ex)
		{
			Crashes.TrackError(ex);
		}
	}
}
