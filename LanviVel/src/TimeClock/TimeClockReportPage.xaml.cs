/*
 * Builds the time clock report page from its compiled XAML and binds it to a TimeClockViewModel
 * from the default service container, reporting construction errors to App Center instead of
 * rethrowing.
 */
using System;
using NormeVia;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.TimeClock
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class TimeClockReportPage : ContentPage
    {
        public TimeClockReportPage()
        {
            try
            {
                InitializeComponent();

                // This throws if no TimeClockViewModel is registered; the catch below then reports
                // it, and the page opens with BindingContext unassigned.
                BindingContext = Ioc.Default.GetRequiredService<TimeClockViewModel>();

            }


            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }

        }
    }
}
