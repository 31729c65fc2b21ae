/*
 * Loads the compiled XAML layout and binds it to a TimeClockViewModel from the shared service
 * container, reporting any construction error to App Center rather than throwing.
 */
using System;
using NormeVia;
using NormeVia.ViewModels;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.TimeClock
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class TimeClockCashDrawersPage
    {
        public TimeClockCashDrawersPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws when no TimeClockViewModel is registered, leaving the
                // page unbound.
                BindingContext = Ioc.Default.GetRequiredService<TimeClockViewModel>();
            }
            catch (Exception e)
            {

                Crashes.TrackError(e);
            }
           
        }
       
    }
}
