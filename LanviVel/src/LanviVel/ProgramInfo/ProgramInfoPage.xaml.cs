/*
 * Builds the program info page, binds it to a view model from the default container, and reports
 * construction failures to App Center instead of rethrowing.
 */
using System;
using LanviVel.ViewModels;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.ProgramInfo;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class ProgramInfoPage : ContentPage
{

	public ProgramInfoPage()
	{
		try
		{
			InitializeComponent();

			BindingContext = Ioc.Default.GetRequiredService<ProgramInfoViewModel>();
		}
		catch (Exception ex)
		{
			// The exception is swallowed, so the page can still be shown without its layout or
			// binding context.
			Crashes.TrackError(ex);
		}
	}
}
