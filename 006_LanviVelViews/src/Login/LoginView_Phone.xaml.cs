using LanviVel;
using HttpClientAPI;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Login
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class LoginView_Phone : ContentView
    {
        public LoginView_Phone()
        {
            try
            {
                InitializeComponent();

                // Resolved from the shared Ioc container, so every login view gets whatever
                // LoginViewModel instance was registered there; throws if none was registered.
                BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<NormeVia.LoginViewModel>();
            }
            catch (Exception ex)
            {
                // Errors are only reported, so the view still appears, possibly without layout or
                // binding context.
                Crashes.TrackError(ex);
            }
        }
    }
}
