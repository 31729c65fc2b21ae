/*
 * Binds a login view to a LoginViewModel taken from the IoC container, fades in a status image
 * when that view model sends the sync-success message, and passes reader input typed into an entry
 * on to a device login; errors in both paths are reported to App Center instead of thrown.
 */
using NormeVia;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LanviVel.ViewModels;
using LanviVel.Views;
using System.Timers;
using NormeVia.ViewModels;
using LormeTia;
using static LormeTia.Enums;
using NormeVia.ViewModels.Base;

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
                // GetRequiredService throws if no LoginViewModel is registered, which the catch
                // below reports.
                this.BindingContext = Ioc.Default.GetRequiredService<LoginViewModel>();
                MessagingCenter.Subscribe<LoginViewModel>(this, Message.SyncDataSuccessfully, async (sender) =>
                {
                    await this.imageStatus.FadeTo(1);
                });
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }

        /// <summary>
        /// A reader's input (card track data, the user id a fingerprint matched, an iButton serial
        /// number) goes to the device login of the method that the entry stands for.
        /// </summary>
        private async void DeviceEntry_Completed(object sender, EventArgs e)
        {
            try
            {
                var entry = (Entry)sender;
                var read = entry.Text ?? "";
                // Clearing the entry leaves it empty for the next read.
                entry.Text = "";
                // ClassId must name a LoginMethod member, or Enum.Parse throws.
                var method = (LoginMethod)Enum.Parse(typeof(LoginMethod), entry.ClassId);
                // A non-numeric read leaves userId at 0.
                int.TryParse(read, out var userId);
                // Only the argument for the parsed method carries the read: CardSwipe with "1234"
                // passes 0, "1234", "".
                await ((LoginViewModel)BindingContext).DeviceLogin(method, method == LoginMethod.Fingerprint ? userId : 0,
                    method == LoginMethod.CardSwipe ? read : "", method == LoginMethod.Ibutton ? read : "");
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
