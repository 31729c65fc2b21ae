/*
 * Page that builds its XAML content and binds it to the OrderEntryViewModel taken from the default
 * service container.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class RefundConfirmationView : ContentPage
{
    public RefundConfirmationView()
    {
        // Any exception from either step is sent to Crashes.TrackError and not rethrown. If one
        // occurs, BindingContext stays unassigned.
        try { InitializeComponent(); BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>(); } catch (Exception e) { Crashes.TrackError(e); }
    }
}
