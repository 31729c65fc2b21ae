/*
 * Builds the bar recipes page from compiled XAML and binds it to the order-entry view model from
 * the default IoC container.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry;
[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class BarRecipesView : ContentPage
{
	public BarRecipesView()
	{
		try
		{
			InitializeComponent();

            BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
        }
        catch (Exception ex)
		{
			// The error is reported but swallowed, so the page still opens, possibly without a
			// binding context.
			Crashes.TrackError(ex);
		}
	}
}
