/*
 * Checks whether the configured service answers its heartbeat. ServiceCheck makes its own GET with
 * a five-second timeout and turns the boolean body into a ServiceCheckResult. It returns firstTime
 * at once for one specific IP setting. ServiceCheckMainPage asks the registered IRepository's
 * client instead, and on failure pushes ConnectionPage onto the current navigation stack.
 */
using System;
using System.Diagnostics;
using System.Net.Http;
using System.Threading.Tasks;
using NormeVia;
using LanviVel.ViewModels;
using LanviVel.Services;
using Newtonsoft.Json;
using LanviVel.Views.Connection;
using Xamarin.Forms;
using System.Linq;
using CommunityToolkit.Mvvm.DependencyInjection;

namespace LanviVel.Utilities
{
    public static class ConnectivityHelpers
    {
        public enum ServiceCheckResult
        {
            ok,
            error,
            firstTime
        }

        public static async Task<ServiceCheckResult> ServiceCheck()
        {
            try
            {
                // When the stored IP equals exactly this literal, no request is made and the
                // caller gets firstTime.
                if (SettingsHelpers.Ip() == "192.168.1.x") return ServiceCheckResult.firstTime;

                var address = SettingsHelpers.BaseAddress();
                using (var httpClient = new HttpClient() { Timeout = TimeSpan.FromSeconds(5) })
                {
                    var response = await httpClient.GetAsync($"{address}utilities/heartbeat");
                    // The status code is not checked. A body that is not JSON true or false makes
                    // deserialization throw, which ends in the catch and yields error, as a
                    // timeout or connection failure also does.
                    bool r = JsonConvert.DeserializeObject<bool>(response.Content.ReadAsStringAsync().Result);


                    return r ? ServiceCheckResult.ok : ServiceCheckResult.error;
                }
            }
            catch (Exception)
            {
                return ServiceCheckResult.error;
            }
        }

        public static async Task<bool> ServiceCheckMainPage()
        {
            try
            {
                var repository = Ioc.Default.GetRequiredService<IRepository>();

                if (!await repository.HttpClient.HeartBeat())
                {
                    // Skips the push when the top page's title is Connection Settings, so repeated
                    // failed checks do not stack copies of that page.
                    if (Application.Current.MainPage.Navigation.NavigationStack.Last().Title != "Connection Settings")
                    {
                        ConnectionPageViewModel cvm = Ioc.Default.GetRequiredService<ConnectionPageViewModel>();
                        cvm.IsMainPageLoaded = true;
                        await PagesFactory.PushAsync<ConnectionPage>(true);
                    }
                }

                // Returns true whenever no exception occurred, even when the heartbeat failed and
                // the connection page was pushed.
                return true;

            }
            catch (Exception)
            {
                if (Application.Current.MainPage.Navigation.NavigationStack.Last().Title != "Connection Settings")
                {
                    ConnectionPageViewModel cvm = Ioc.Default.GetRequiredService<ConnectionPageViewModel>();
                    cvm.IsMainPageLoaded = true;
                    await PagesFactory.PushAsync<ConnectionPage>(true);
                }
                return false;
            }
        }
    }
}
