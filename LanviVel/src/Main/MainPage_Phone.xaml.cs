/*
 * Builds the phone main page, placing a login view in its grid and binding to the shared main
 * window object, and turns the hardware back button into a way of reopening the login screen.
 */
using LanviVel.Utilities;
using LanviVel.Views.Login;
using NormeVia;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using CommunityToolkit.Mvvm.ComponentModel;
using Microsoft.Extensions.DependencyInjection;
using LanviVel.Services;

namespace LanviVel.Views.Main
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class MainPage_Phone : ContentPage
    {
        public MainPage_Phone()
        {
            try
            {
                InitializeComponent();
                LoginView_Phone loginView = new LoginView_Phone();
                grdLogin.Children.Add(loginView);
                BindingContext = ServiceReferences.MainWindowRef();
                MainPageShared.InitializeMessenger(this);
            }
            catch (System.Exception ex)
            {
                // A failure here is only reported, so the page may show without the login view or
                // binding.
                Crashes.TrackError(ex);
            }
        }
        protected override bool OnBackButtonPressed()
        {
            try
            {
                // Both branches return true, so back never leaves the page; it only makes the
                // login screen visible.
                if (ServiceReferences.MainWindowRef().LoginScreenVisible)
                {
                    return true;
                }
                ServiceReferences.MainWindowRef().LoginScreenVisible = true;
                return true;
            }
            catch (System.Exception ex)
            {
                Crashes.TrackError(ex);
                // Returning false hands the press to the default back handling.
                return false;
            }
        }
    }
}
