/*
 * Builds the compiled XAML page and binds it to an OrderEntryViewModel from the shared service
 * container, reporting setup failures to App Center instead of throwing.
 */
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia.ViewModels.OrderEntry;

using CommunityToolkit.Mvvm.DependencyInjection;
namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class MiscItemView : ContentPage
    {
        public MiscItemView()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if the view model isn't registered; the catch then
                // leaves the page with no binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
