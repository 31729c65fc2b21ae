/*
 * Shows the order-entry modifiers page bound to an OrderEntryViewModel from the Ioc container, and
 * lets that view model decide whether the back button leaves the page; errors are logged to App
 * Center and swallowed.
 */
using NormeVia.ViewModels.OrderEntry;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    
    public partial class ModifiersPage : ContentPage
    {
        public ModifiersPage()
        {
            try
            {
                InitializeComponent();
                BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
        protected override bool OnBackButtonPressed()
        {
            try
            {
                var viewModel = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<OrderEntryViewModel>();
                // Returning true cancels default back navigation, so a false result from
                // ModifierScreenHide keeps the page open.
                return viewModel.ModifierScreenHide(false) ? false : true;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                // After an error, returning false lets default back navigation proceed.
                return false;
            }
        }
    }
}
