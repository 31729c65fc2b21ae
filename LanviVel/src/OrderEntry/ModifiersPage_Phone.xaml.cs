/*
 * A Xamarin.Forms page binds to the OrderEntryViewModel from Ioc.Default and asks that view model
 * how to handle the hardware back button, reporting any exception to App Center instead of
 * throwing.
 */
using System;
using CommunityToolkit.Mvvm.DependencyInjection;
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class ModifiersPage_Phone : ContentPage
    {
        public ModifiersPage_Phone()
        {
            try
            {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
            }
        }

        protected override bool OnBackButtonPressed()
        {
            try
            {
                // If ModifierScreenHide(false) returns true, this returns false and Xamarin.Forms
                // performs the normal back navigation. Otherwise it returns true and the back
                // press is consumed.
                return !Ioc.Default.GetRequiredService<OrderEntryViewModel>().ModifierScreenHide(false);
            }
            catch (Exception ex)
            {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
                // After an error, the normal back navigation still happens.
                return false;
            }
        }
    }
}
