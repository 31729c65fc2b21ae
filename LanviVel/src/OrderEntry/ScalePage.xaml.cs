/*
 * Loads the compiled XAML page and binds it to an OrderEntryViewModel resolved from the default
 * service container, reporting setup failures to Crashes instead of throwing.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class Scale : ContentPage
	{
		public Scale()
		{
			try
			{
	            InitializeComponent();
	            // GetRequiredService throws when no OrderEntryViewModel is registered, so the
	            // catch leaves the page shown without this binding context.
	            BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
			}
			catch (Exception ex)
			{
				Crashes.TrackError(ex);
			}
	    }
	}
}
