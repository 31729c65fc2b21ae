/*
 * Builds the page and binds it to the order-entry view model from the default service container,
 * logging any construction failure to crash tracking rather than throwing.
 */
using System;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class NewBarTabView : ContentPage
{
    #region Constructor

    public NewBarTabView()
    {
        try
        {
            InitializeComponent();
            BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
        }
        catch (Exception ex)
        {
            // If either step throws, the page is still created but has no view model bound.
            Crashes.TrackError(ex);
        }
    }

    #endregion
}
