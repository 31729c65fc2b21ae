/*
 * Builds the view from compiled XAML and binds it to the OrderEntryViewModel from the default
 * container, reporting construction errors to App Center instead of throwing.
 */
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class MenuCategoriesView : ContentView
    {
        public MenuCategoriesView()
        {
            try
            {

                InitializeComponent();
                // GetRequiredService throws if the view model is unregistered; the catch then
                // leaves the view with no binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (System.Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
