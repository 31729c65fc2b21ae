/*
 * Launches AndroidHost.dll as a child process through dotnet, writes a typed script to its
 * standard input and reads back its standard output (the screen) and its standard error (tracked
 * events, enabled by APPCENTER_STDERR). Each run gets a preferences file through
 * WELSANEX_PREFERENCES: either one written to point at the shared data service, or a path the test
 * chooses. Tests that change shared rows (the auto-logout interval in A5) set them back
 * afterwards, while A2 and A4 leave their rows in place. Run waits up to 90 s for the process to
 * exit and kills its process tree if it has not.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading.Tasks;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The session jobs from the program's start: the app runs in its host (a child process, as a user
    /// starts it) on a typed script, against one data service over a fresh store database.
    /// </summary>
    public class SessionJobsTests : IClassFixture<RunningDataService>
    {
        /// <summary>
        /// Taps the four PIN digits and OK, then leaves 2.5 s for the login to finish.
        /// </summary>
        const string Pin1234 = "tap 1\ntap 2\ntap 3\ntap 4\ntap OK\nwait 2500\n";
        readonly RunningDataService service;
        /// <summary>
        /// Written into the default preferences so the host connects to this fixture.
        /// </summary>
        readonly int port;

        public SessionJobsTests(RunningDataService service)
        {
            this.service = service;
            port = new Uri(service.BaseAddress).Port;
        }

        /// <summary>Starts the host with its own preferences, types the script and returns what it printed (screen and tracked errors).</summary>
        (string Screen, string Errors, bool Exited) Run(string preferences, string script, bool quit = true)
        {
            if (preferences == null)
            {
                preferences = Path.Combine(service.Folder, Guid.NewGuid() + ".json");
                File.WriteAllText(preferences, $"{{\"DataServiceIp\":\"127.0.0.1\",\"DataServicePort\":\"{port}\"}}");
            }
            var start = new ProcessStartInfo("dotnet", Path.Combine(AppContext.BaseDirectory, "AndroidHost.dll"))
            {
                RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true, UseShellExecute = false
            };
            start.Environment["WELSANEX_PREFERENCES"] = preferences;
            start.Environment["APPCENTER_STDERR"] = "1";
            using var host = Process.Start(start);
            // Both reads start before any input is written, so neither output pipe can fill and
            // block the child.
            var errors = host.StandardError.ReadToEndAsync();
            var screen = host.StandardOutput.ReadToEndAsync();
            // The leading 4 s wait lets the app start before the script runs; quit is appended
            // only when the test does not expect the app to end by itself.
            host.StandardInput.Write("wait 4000\n" + script + (quit ? "quit\n" : ""));
            host.StandardInput.Flush();
            // Closing standard input ends the script for the host.
            if (quit) host.StandardInput.Close();
            var exited = host.WaitForExit(90000);
            // Kill(true) also ends the child's own child processes.
            if (!exited) host.Kill(true);
            // The reads complete once the process has exited or been killed and its pipes close.
            return (screen.Result, errors.Result, exited);
        }

        [Fact]
        public async Task A1_ConnectionPageSavesTheServiceAndTheHeartbeatReturnsToItWhenTheServiceStops()
        {
            // A second data service that this test stops part-way through the run.
            var stopping = new RunningDataService();
            await stopping.InitializeAsync();
            var stoppingPort = new Uri(stopping.BaseAddress).Port;
            var preferences = Path.Combine(service.Folder, Guid.NewGuid() + ".json");
            // The script saves the second service's address and port, then waits 16 s so the host
            // is still running when the service stops.
            var running = Task.Run(() => Run(preferences, $"type 1 127.0.0.1\ntype 2 {stoppingPort}\ntap Save & Test\nwait 3000\nshow\nwait 16000\n"));
            // Stops the service 11 s in, while the host is still inside its 16 s wait.
            await Task.Delay(11000);
            await stopping.DisposeAsync();
            // A data service sets the SQL folder for the whole process: the shared one's again.
            Environment.SetEnvironmentVariable("WELSANEX_SQL_FOLDER", service.Folder);
            var run = await running;

            Assert.Contains("Connection successful", run.Screen);
            var main = run.Screen.Substring(run.Screen.IndexOf("> show"));
            // The main page shows PIN login after the connection is saved; a heartbeat failure
            // then brings back the connection page.
            Assert.Matches("=== MainPage ===[^=]*PIN ?LOGIN", main);
            Assert.Contains("=== Connection Settings ===", main);
            // The preferences file holds the port typed into the connection page.
            Assert.Contains($"\"DataServicePort\":\"{stoppingPort}\"", File.ReadAllText(preferences));
        }

        [Fact]
        public async Task A2_PinLogsInShowsTheTilesAndAnUnknownOrDisabledPinIsRefused()
        {
            // LoginId 4321 belongs to a disabled user (Disable = 1).
            await service.Client.SQLExecute("INSERT INTO Users (UserId, FirstName, LastName, LoginId, UserName, LoginPassword, PermissionId, LanguageId, Disable, TimeClockMandatory) VALUES (3, 'Dan', 'Disabled', 4321, 'dan', 'dan', 2, 1, 1, 0)");
            // Tries 99 (unknown), then 4321 (disabled), types 7 and clears it with C, then logs in
            // with 1234.
            var run = Run(null, "tap 9\ntap 9\ntap OK\nwait 1500\ntap 4\ntap 3\ntap 2\ntap 1\ntap OK\nwait 1500\ntap 7\ntap C\n" + Pin1234);
            Assert.Contains("INVALID LOGINID", run.Screen);
            Assert.Contains("USER DISABLED", run.Screen);
            var afterDelete = run.Screen.Substring(run.Screen.IndexOf("> tap C"));
            // After C no PIN dot shows until the next digit is typed.
            Assert.DoesNotContain("●", afterDelete.Substring(0, afterDelete.IndexOf("> tap 1")));
            Assert.Contains("WELCOME MARY MANAGER", run.Screen);
            Assert.Contains("| TIME CLOCK", run.Screen);
        }

        [Fact]
        public void A3_UserNameAndPasswordLogIn()
        {
            var run = Run(null, "tap ABC\ntap LOGIN\ntype 10 manager\ntype 11 wrong\ntap LOGIN\nwait 1500\ntype 11 manager\ntap LOGIN\nwait 2500\n");
            Assert.Contains("ENTERAUSERNAME", run.Screen);
            Assert.Contains("INVALID PASSWORD", run.Screen);
            Assert.Contains("WELCOME MARY MANAGER", run.Screen);
        }

        [Fact]
        public async Task A4_FingerprintAndCardSwipeReachTheDeviceLogin()
        {
            // Gives the server (UserId 2) card data matching the swipe typed later.
            await service.Client.SQLExecute("UPDATE Users SET CardTrackData = 'SERVERCARD' WHERE UserId = 2");
            // The fingerprint reader gives a user id: an unknown one is refused, Mary's (1) logs her in; after logout, Sam's card.
            var run = Run(null, "tap FINGERPRINT\ntype 9 99\nwait 1500\ntype 9 1\nwait 2500\ntap #1\nwait 1000\ntap CARDSWIPE\ntype 10 SERVERCARD\nwait 2500\n");
            var unknown = run.Screen.Substring(run.Screen.IndexOf("> type 9 99"));
            // Only the output between the two fingerprint entries is checked for the refusal.
            Assert.Contains("INVALID USER", unknown.Substring(0, unknown.IndexOf("> type 9 1")));
            Assert.Contains("WELCOME MARY MANAGER", unknown.Substring(unknown.IndexOf("> type 9 1")));
            Assert.Contains("WELCOME SAM SERVER", run.Screen);
        }

        [Fact]
        public async Task A5_LogoutAndAutoLogoutReturnToTheLoginOverlay()
        {
            // Sets auto-logout to 8; the finally block puts it back to 0 so other tests on this
            // database stay logged in.
            await service.Client.SQLExecute("UPDATE LocationSettingsNumeric SET SettingValue = 8 WHERE SettingKey = 'AutoLogoutInterval'");
            try
            {
                // Logs in, logs out with #1, logs in again, then waits 8 s so auto-logout fires.
                var run = Run(null, Pin1234 + "wait 1000\ntap #1\nwait 1000\n" + Pin1234 + "wait 8000\n");
                var logout = run.Screen.Substring(run.Screen.IndexOf("> tap #1"));
                Assert.Contains("PINLOGIN", logout.Substring(0, logout.IndexOf("> tap 1")));
                var again = logout.Substring(logout.IndexOf("> tap OK"));
                Assert.Contains("WELCOME MARY MANAGER", again);
                // The last main page shown is the login overlay, after auto-logout.
                Assert.Contains("PINLOGIN", again.Substring(again.LastIndexOf("=== MainPage ===")));
            }
            finally { await service.Client.SQLExecute("UPDATE LocationSettingsNumeric SET SettingValue = 0 WHERE SettingKey = 'AutoLogoutInterval'"); }
        }

        [Fact]
        public void A6_SyncReloadsTheData()
        {
            var run = Run(null, "tap Sync\nwait 6000\n");
            // Split gives one more part than there are matches, so 2 means one session at start
            // and one after Sync.
            Assert.Equal(2, run.Errors.Split("Session Started").Length - 1);
        }

        [Fact]
        public void A7_ProgramInfoShowsTheVersionAndTheUpdateCheck()
        {
            var run = Run(null, "tap Info\nwait 2000\n");
            Assert.Contains("=== PROGRAM INFORMATION ===", run.Screen);
            // The version has four dot-separated numbers, followed by the update check result.
            Assert.Matches(@"\d+\.\d+\.\d+\.\d+   -   (up to date|update available)", run.Screen);
        }

        [Fact]
        public void A8_CloseAppEndsTheApp()
        {
            var preferences = Path.Combine(service.Folder, Guid.NewGuid() + ".json");
            // quit is false: the app must end on Close App by itself.
            var run = Run(preferences, $"type 1 127.0.0.1\ntype 2 {port}\ntap Close App\nwait 3000\nshow\n", quit: false);
            Assert.True(run.Exited);
            // The app ended before it read "show", so no echo of it appears.
            Assert.DoesNotContain("> show", run.Screen);
            // The address typed into the connection page was saved before the app closed.
            Assert.Contains("\"DataServiceIp\":\"127.0.0.1\"", File.ReadAllText(preferences));
        }

        [Fact]
        public void A9_SettingsEditorSavesAndReadsBackAfterARestart()
        {
            var preferences = Path.Combine(service.Folder, Guid.NewGuid() + ".json");
            // Starts from a file that holds only the connection, so the saved settings come only
            // from the editor.
            File.WriteAllText(preferences, $"{{\"DataServiceIp\":\"127.0.0.1\",\"DataServicePort\":\"{port}\"}}");
            var first = Run(preferences, Pin1234 + "tap SETTINGS\nwait 2000\ntype 4 3\ntype 6 DC Direct\nwait 500\ntap Close\nwait 500\n");
            // After the editor closes, the file holds this saved TabletId.
            Assert.Contains("\"TabletId\":\"53\"", File.ReadAllText(preferences));
            Assert.Contains("=== MainPage ===", first.Screen.Substring(first.Screen.IndexOf("> tap Close")));
            // After a restart the saved card interface shows the CREDIT CARDS tile before the settings page opens.
            var run = Run(preferences, Pin1234 + "tap SETTINGS\nwait 2000\n");
            // Checks only the output before SETTINGS was tapped, so the tile comes from the saved
            // card interface at start.
            Assert.Contains("| CREDIT CARDS", run.Screen.Substring(0, run.Screen.IndexOf("> tap SETTINGS")));
            Assert.Contains("[4] picker: 3 (items:", run.Screen);
            Assert.Contains("[6] picker: DC Direct (items: Enter Manually, DC Direct)", run.Screen);
        }
    }
}
