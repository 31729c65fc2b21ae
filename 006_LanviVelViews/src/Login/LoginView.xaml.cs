using NormeVia;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Login
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class LoginView : ContentView
    {
        public LoginView()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if no LoginViewModel is registered; the catch then
                // reports it and the view is left without a binding context.
                this.BindingContext = Ioc.Default.GetRequiredService<LoginViewModel>();
            }
            catch (Exception ex)
            {
                // Reporting the error instead of rethrowing keeps the view constructible.
                Crashes.TrackError(ex);
            }
        }
    }
}
