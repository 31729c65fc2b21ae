/*
 * Builds the connection page from its XAML and binds it to a view model from the default service
 * container, reporting construction errors to App Center rather than throwing.
 */
using LanviVel.ViewModels;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using System;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Connection
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class ConnectionPage : ContentPage
    {
        public ConnectionPage()
        {
            // GetRequiredService throws when the view model is not registered, which lands in this
            // catch.
            try
            {
                InitializeComponent();

                // Set context
                BindingContext = Ioc.Default.GetRequiredService<ConnectionPageViewModel>();
            }
            catch (Exception ex)
            {
                // The error is only reported, so the page is still returned, possibly without its
                // controls or binding context.
                Crashes.TrackError(ex);
            }
        }
    }
}
