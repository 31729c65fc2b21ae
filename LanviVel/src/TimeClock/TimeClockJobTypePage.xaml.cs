/*
 * Builds the time-clock job-type page from its compiled XAML and binds it to a view model from the
 * default service container, reporting construction failures to crash analytics.
 */
using NormeVia;

using CommunityToolkit.Mvvm.DependencyInjection;

using Microsoft.AppCenter.Crashes;

using System;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.TimeClock
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class TimeClockJobTypePage : ContentPage
    {
        public TimeClockJobTypePage()
        {
            try
            {
                InitializeComponent();
                // An unregistered view model throws here; the catch records it and the page stays
                // without a binding context.
                BindingContext = Ioc.Default.GetRequiredService<TimeClockViewModel>();
            }
            catch (Exception ex) { Crashes.TrackError(ex); }
        }
    }
}
