/*
 * Holds device details and the latest release info for a program information view. The constructor
 * runs Setup, which builds a fresh AndroidDeviceInfo from Xamarin.Essentials DeviceInfo and starts
 * NewReleaseCheck in the background. Setup runs again whenever a XamarinProgramInfoMessage
 * arrives, and a repeating hourly timer reruns only the release check. NewReleaseCheck downloads
 * the server's version record and compares it with the installed version. It then updates the
 * display text and color and broadcasts the result as a XamarinNewReleaseMessage.
 */
using LormeTia;
using static LormeTia.StandardMessages;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using CommunityToolkit.Mvvm.Messaging;
using System;
using System.Net.Http;
using System.Threading.Tasks;
using System.Windows.Input;
using Xamarin.Essentials;
using Xamarin.Forms;

namespace LanviVel.ViewModels
{
    internal class ProgramInfoViewModel : ObservableObject
    {
        public ICommand OpenPlayStoreCommand
        {
            get => openPlayStoreCommand;
            set
            {
                // Setters return early on an equal value, so bindings get PropertyChanged only
                // when something changed.
                if (object.Equals(openPlayStoreCommand, value)) return;
                openPlayStoreCommand = value;
                OnPropertyChanged();
            }
        }

        public AndroidPosReleaseInfo AndroidPosReleaseInfo
        {
            get => androidPosReleaseInfo;
            set
            {
                if (object.Equals(androidPosReleaseInfo, value)) return;
                androidPosReleaseInfo = value;
                OnPropertyChanged();
            }
        }

        public AndroidDeviceInfo AndroidDeviceInfo
        {
            get => androidDeviceInfo;
            set
            {
                if (object.Equals(androidDeviceInfo, value)) return;
                androidDeviceInfo = value;
                OnPropertyChanged();
            }
        }

        public Color InstalledVersionTextColor
        {
            get { return installedVersionTextColor; }
            set
            {
                if (installedVersionTextColor == value) return;
                installedVersionTextColor = value;
                OnPropertyChanged(nameof(InstalledVersionTextColor));
            }
        }

        public ProgramInfoViewModel()
        {
            try
            {
                this.Setup();
                // The command parameter is ignored, and any failure is handled inside
                // OpenPlayStore's own catch.
                this.OpenPlayStoreCommand = new RelayCommand<object>(async x => await this.OpenPlayStore());

                // The messenger holds this view model weakly; each received message rebuilds both
                // info objects through Setup.
                WeakReferenceMessenger.Default.Register<XamarinProgramInfoMessage>(this, (r, x) =>
                {
                    this.Setup();
                });
                // timer set to 1 hour
                Device.StartTimer(TimeSpan.FromHours(1), () =>
                {
                    // The check runs on a thread-pool task so the timer callback returns at once;
                    // returning true keeps the timer firing every hour.
                    Task.Run(async () => { await this.NewReleaseCheck(); });
                    return true;
                });
            }
            catch (Exception e)
            {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(e);
            }
        }

        private ICommand openPlayStoreCommand;
        private AndroidPosReleaseInfo androidPosReleaseInfo;
        private AndroidDeviceInfo androidDeviceInfo;
        private Color installedVersionTextColor;

        private void Setup()
        {
            try
            {
                // New instances replace the old ones, so the bound view gets a change notification
                // for each.
                this.AndroidPosReleaseInfo = new AndroidPosReleaseInfo();
                this.AndroidDeviceInfo = new AndroidDeviceInfo();
                this.AndroidDeviceInfo.DeviceIdiom = DeviceInfo.Idiom.ToString();
                this.AndroidDeviceInfo.DeviceModel = DeviceInfo.Model;
                this.AndroidDeviceInfo.DeviceName = DeviceInfo.Name;
                this.AndroidDeviceInfo.Manufacturer = DeviceInfo.Manufacturer;
                this.AndroidDeviceInfo.Platform = DeviceInfo.Platform.ToString();
                this.AndroidDeviceInfo.VersionString = DeviceInfo.VersionString;
                // Setup does not wait for the result, and NewReleaseCheck catches and logs its own
                // errors.
                Task.Run(async () => { await this.NewReleaseCheck(); });
            }
            catch (Exception e)
            {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(e);
            }
        }

        private async Task<bool> OpenPlayStore()
        {
            try
            {
                await Browser.OpenAsync("https://play.google.com/store/apps/details?id=com.zenrarex.lanvivel", BrowserLaunchMode.External);
                return true;
            }
            catch (Exception ex)
            {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
                return false;
            }
        }

        public async Task<bool> NewReleaseCheck()
        {
            try
            {
                // Reset first, so that if the request or parsing fails the view shows an empty
                // release record rather than stale data.
                this.AndroidPosReleaseInfo = new AndroidPosReleaseInfo();
                using (HttpClient client = new HttpClient())
                {
                    string currentRelease = VersionTracking.CurrentVersion;
                    client.BaseAddress = new Uri(Utilities.SettingsHelpers.UpdateServer());
                    client.DefaultRequestHeaders.Accept.Clear();
                    client.DefaultRequestHeaders.Accept.Add(new System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"));

                    HttpResponseMessage r = await client.GetAsync("api/androidposversion");
                    // A non-success status throws here, which ends in the catch that logs the
                    // error and returns false.
                    r.EnsureSuccessStatusCode();

                    this.AndroidPosReleaseInfo = Newtonsoft.Json.JsonConvert.DeserializeObject<AndroidPosReleaseInfo>(r.Content.ReadAsStringAsync().Result);
                    this.AndroidPosReleaseInfo.TimeStamp = this.AndroidPosReleaseInfo.TimeStamp.ToUniversalTime();
                    this.AndroidPosReleaseInfo.LastCheck = DateTime.Now.ToUniversalTime();

                    // Plain string comparison: any difference counts as an update, e.g. server
                    // 2.1.0 against installed 2.0.5, or even 2.0 against 2.0.0. Only identical
                    // strings mean up to date.
                    if (this.AndroidPosReleaseInfo.Version != currentRelease)
                    {
                        this.AndroidPosReleaseInfo.UpdateAvailable = true;
                    }
                    else
                    {
                        this.AndroidPosReleaseInfo.UpdateAvailable = false;
                    }
                    string updateStatusNote = this.AndroidPosReleaseInfo.UpdateAvailable ? "update available" : "up to date";
                    // For example, installed 2.0.5 with a differing server version gives "2.0.5
                    // -   update available".
                    this.AndroidPosReleaseInfo.InstalledVersion = currentRelease + "   -   " + updateStatusNote;
                    this.InstalledVersionTextColor = this.AndroidPosReleaseInfo.UpdateAvailable ? Color.Firebrick : Color.DarkGreen;
                    // Other subscribers learn the result without holding a reference to this view
                    // model.
                    WeakReferenceMessenger.Default.Send(new XamarinNewReleaseMessage() { UpdateAvailable = this.AndroidPosReleaseInfo.UpdateAvailable });

                    // Needed because the setter fired when the deserialized object was assigned.
                    // That was before UpdateAvailable, InstalledVersion and the timestamps were
                    // set on it.
                    this.OnPropertyChanged(nameof(this.AndroidPosReleaseInfo));
                    return true;
                }
            }
            catch (Exception e)
            {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(e);
                return false;
            }
        }
    }
}
