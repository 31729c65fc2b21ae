/*
 * Builds a phone page from its XAML and binds it to a customer-info view model taken from the
 * shared container, reporting any construction error to App Center.
 */
using LanviVel.Views.CustomerInfo;
using Microsoft.AppCenter.Crashes;

namespace LanviVel.Views
{
	[Xamarin.Forms.Xaml.XamlCompilation(Xamarin.Forms.Xaml.XamlCompilationOptions.Compile)]
    public partial class CustomerInfoPage_Phone : Xamarin.Forms.ContentPage
    {
		public CustomerInfoPage_Phone()
		{
			try
			{
				InitializeComponent();
				BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<NormeVia.ViewModels.CustomerInfo.CustomerInfoViewModel>();
			}
			catch (System.Exception e)
			{
				// Errors are reported and swallowed, so the page can still open without a binding
				// context if resolution fails.
				Crashes.TrackError(e);
			}
		}
	}
}
