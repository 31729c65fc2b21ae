using LanviVel.ViewModels;
using LanviVel.Views;
using NormeVia;
using System.Timers;
using NormeVia.ViewModels;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LormeTia;
using NormeVia.ViewModels.Base;
using LanviVel.Controls;
using LanviVel.Helpers;
using LanviVel.Models;
namespace LanviVel.Views.Login;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class LoginView : ContentView
{
    public LoginView()
    {
        InitializeComponent();
        // Static subscription kept for this view; each new LoginView adds another handler, and
        // nothing shown unsubscribes.
        MessagingCenter.Subscribe<LoginViewModel>(this, Message.SyncDataSuccessfully, async (sender) =>
        {
            // Fades to full opacity, so the status image stays invisible until sync succeeds.
            await this.imageStatus.FadeTo(1);
        });
    }
}
