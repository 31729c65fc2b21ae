/*
 * Builds the time clock status page from compiled XAML and binds it to a container-resolved
 * TimeClockViewModel, sending construction errors to App Center instead of throwing.
 */
using Microsoft.AppCenter.Crashes;
using System;
using LormeTia;
using CommunityToolkit.Mvvm.DependencyInjection;
using NormeVia;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.TimeClock
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class TimeClockCurrentStatusPage : ContentPage
    {
        public TimeClockCurrentStatusPage()
        {
            try
            {
                InitializeComponent();

                // GetRequiredService throws if the view model is unregistered, leaving the page
                // without a binding context.
                BindingContext = Ioc.Default.GetRequiredService<TimeClockViewModel>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
