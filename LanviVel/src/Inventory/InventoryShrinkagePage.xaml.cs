/*
 * Loads the inventory shrinkage page's compiled XAML and binds it to a view model resolved from
 * the shared service container, reporting any construction failure to App Center.
 */
using NormeVia.ViewModels.Inventory;

using Microsoft.AppCenter.Crashes;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Inventory
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class InventoryShrinkagePage : ContentPage
	{
		public InventoryShrinkagePage()
		{
			try
			{
				InitializeComponent();
				BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<InventoryShrinkagePageViewModel>();
			}
			catch (System.Exception ex)
			{
				// The error is reported, not rethrown, so the page still opens, possibly without a
				// binding context if setup failed first.
				Crashes.TrackError(ex);
			}
		}
	}
}
