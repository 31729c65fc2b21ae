/*
 * Builds the phone discounts page from its compiled markup and binds it to an order entry view
 * model resolved from the default service container.
 */
using System;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using CommunityToolkit.Mvvm.DependencyInjection;
using NormeVia.ViewModels.OrderEntry;
using LormeTia;
using FontAwesome;
using Syncfusion.SfAutoComplete.XForms;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class DiscountsPage_Phone : ContentPage
    {
        public DiscountsPage_Phone()
        {
            try
            {
                InitializeComponent();
                // Resolved after InitializeComponent, so bindings declared in the markup pick up
                // this view model; an unregistered view model throws here.
                this.BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception e)
            {
                // The error is reported and swallowed, so the page may still open without bindings
                // or controls.
                Crashes.TrackError(e);
            }
        }


    }
}
