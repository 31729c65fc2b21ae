/*
 * Builds a XAML page and binds it to the OrderEntryViewModel taken from the default IoC container,
 * reporting any construction failure to App Center.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class VerifyRetailInventoryView : ContentPage
{
    public VerifyRetailInventoryView()
    {
        try
        {
            InitializeComponent();
            BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
        }
        catch (Exception ex)
        {
            // The exception is not rethrown, so the page is still created, but without a binding
            // context.
            Crashes.TrackError(ex);
        }
    }
}
