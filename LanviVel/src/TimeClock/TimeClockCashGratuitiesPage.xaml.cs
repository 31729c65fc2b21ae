/*
 * Creates a page that binds to the TimeClockViewModel taken from the default service container,
 * and records setup errors with crash reporting instead of throwing.
 */
using System;
using NormeVia;
using NormeVia.ViewModels;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.TimeClock;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class TimeClockCashGratuitiesPage : ContentPage
{
    public TimeClockCashGratuitiesPage()
    {
        try
        {
            InitializeComponent();
        
            BindingContext = Ioc.Default.GetRequiredService<TimeClockViewModel>();
        }
        catch (Exception e)
        {
            // The error is recorded and not rethrown, so the page still gets created even if its
            // layout or view model failed to load.
            Crashes.TrackError(e);
        }
    }
    
}
