using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia;
using LanviVel.Utilities;
using Microsoft.AppCenter.Crashes;

namespace LanviVel.Views.Main
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class MainPage : ContentPage
    {
        public MainPage()
        {
            try
            {
                InitializeComponent();
                
                var loginPage = new LanviVel.Views.Login.LoginView();
                grdLogin.Children.Add(loginPage);
                BindingContext =  ServiceReferences.MainWindowRef();

                MainPageShared.InitializeMessenger(this);
            }
            catch(Exception ex)
            {
                // Any failure is reported and swallowed, so the page still appears, possibly
                // without the sign-in view or binding.
                Crashes.TrackError(ex);
            }
        }

        protected override bool OnBackButtonPressed()
        {
            try
            {
                // Back never leaves the app: true always consumes the press, and it only switches
                // to the sign-in screen when that screen is hidden.
                if (ServiceReferences.MainWindowRef().LoginScreenVisible)
                {
                    return true;
                }

                ServiceReferences.MainWindowRef().LoginScreenVisible=true;

                return true;
            }
            catch(Exception ex)
            {
                Crashes.TrackError(ex);
                // Returning false lets the platform handle the press, so only a failure while
                // checking or setting the flag can close the page or app.
                return false;
            }
        }
    }
}
