/*
 * Resolves the time clock view model from the shared container, then handles the hardware back
 * button so that a clocked-out user who is limited to, or required to use, the time clock is
 * returned to the login screen.
 */
using System;
using NormeVia;
using CommunityToolkit.Mvvm.DependencyInjection;
using CommunityToolkit.Mvvm.Messaging;
using Microsoft.AppCenter.Crashes;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using static LormeTia.StandardMessages;

namespace LanviVel.Views.TimeClock
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class TimeClockPage : ContentPage
    {
        public TimeClockPage()
        {
            try
            {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<TimeClockViewModel>();
            }
            catch (Exception ee)
            {
                // Errors are reported instead of rethrown, so the page is still created, possibly
                // without a BindingContext.
                Crashes.TrackError(ee);
            }
        }
        protected override bool OnBackButtonPressed()
        {
            var timeClkVm = Ioc.Default.GetRequiredService<TimeClockViewModel>();
            if (timeClkVm.CurrentUser.IsClockedIn == false)
            {
                if (timeClkVm.CurrentUser.CurrentPermission.TimeClockOnly == true 
                    || timeClkVm.CurrentUser.TimeClockMandatory == true)
                {
                    Ioc.Default.GetRequiredService<MainWindowViewModel>().SetLoginScreenVisible(true);
                    WeakReferenceMessenger.Default.Send(new XamarinPopToRootMessage());
                    // Returning true marks the back press as handled, so Xamarin.Forms skips its
                    // own back navigation.
                    return true;
                }
                // Returning false leaves the default back navigation in place.
                return false;
            }
            return false;
        }
    }
}
