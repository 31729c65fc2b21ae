/*
 * Builds the phone new-order page from compiled XAML and binds it to a NewOrderViewModel from the
 * default Ioc container, reporting any failure to App Center.
 */
using System;
using NormeVia;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using CommunityToolkit.Mvvm.DependencyInjection;

namespace LanviVel.Views
{
    // Absolutely fine for a View page to directly use DependencyInjection.
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class NewOrder_Phone : ContentPage
	{
		public NewOrder_Phone()
		{
            try
			{
				InitializeComponent();
				BindingContext = Ioc.Default.GetRequiredService<NewOrderViewModel>();
			}
			catch (Exception e)
			{
				// The exception is reported but not rethrown, so the page is still created,
				// possibly without its binding context.
				Crashes.TrackError(e);
			}
		}
	}
}
