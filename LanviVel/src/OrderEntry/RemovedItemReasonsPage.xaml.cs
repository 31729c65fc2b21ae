/*
 * Builds the page's controls and binds them to a view model resolved from the shared service
 * container.
 */
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class RemovedItemReasonsPage : ContentPage
    {
        public RemovedItemReasonsPage()
        {
            try {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            } catch (System.Exception ex) {
                // The error is reported, not rethrown, so the page still opens, possibly without
                // controls or a binding context.
                Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
            }
        }
    }
}
