/*
 * Builds the phone order-entry buttons page, binds it to the registered OrderEntryViewModel and
 * reports construction errors to App Center instead of throwing.
 */
using LanviVel.ViewModels;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;

using System;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia.ViewModels;
using System.Runtime.CompilerServices;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class ButtonsPage_Phone : ContentPage
    {
        public ButtonsPage_Phone()
        {
            try
            {
                InitializeComponent();

                BindingContext = Ioc.Default.GetRequiredService<NormeVia.ViewModels.OrderEntry.OrderEntryViewModel>();

            }
            catch (Exception ex)
            {
                // The error is swallowed, so the page still appears, possibly without bindings if
                // registration was missing.
                Crashes.TrackError(ex);
            }
        }

    }
}
