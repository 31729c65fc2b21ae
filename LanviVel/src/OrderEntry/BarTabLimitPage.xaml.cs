/*
 * Builds the bar tab limit page from compiled XAML and binds it to the order-entry view model from
 * the default container.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry;
[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class BarTabLimitView 
{
	public BarTabLimitView()
	{
		try
		{
            InitializeComponent();
            // GetRequiredService throws if the view model is unregistered; the catch then reports
            // it and leaves the page unbound.
            BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
        }
        catch (Exception ex)
		{
			Crashes.TrackError(ex);
		}
	}
}
