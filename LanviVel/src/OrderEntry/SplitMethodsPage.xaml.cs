/*
 * Code-behind for an order-entry page that loads its compiled XAML layout and takes its view model
 * from the shared service container.
 */
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SplitMethodsPage : ContentPage
    {
        public SplitMethodsPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if no OrderEntryViewModel is registered, so the page
                // is left without a binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (System.Exception e)
            {
                // The error is reported to App Center and swallowed, so the page is still created
                // even when setup fails.
                Crashes.TrackError(e);
            }
        }
    }
}
