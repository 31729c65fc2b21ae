using System;
using System.Diagnostics;
using System.IO;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// Jobs B1-B5 from the program's start: the app runs in its host (a child process) on a typed
    /// script, logged in with PIN 1234, against one data service over a fresh store database.
    /// </summary>
    public class OrderStartTests : IClassFixture<RunningDataService>
    {
        const string Login = "wait 4000\ntap 1\ntap 2\ntap 3\ntap 4\ntap OK\nwait 2500\n";
        readonly int port;

        public OrderStartTests(RunningDataService service) => port = new Uri(service.BaseAddress).Port;

        /// <summary>Runs the host on the script after logging in; returns what it printed from the first New Order tap on.</summary>
        string Run(string script)
        {
            var preferences = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".json");
            File.WriteAllText(preferences, $"{{\"DataServiceIp\":\"127.0.0.1\",\"DataServicePort\":\"{port}\"}}");
            var start = new ProcessStartInfo("dotnet", Path.Combine(AppContext.BaseDirectory, "AndroidHost.dll"))
            {
                RedirectStandardInput = true, RedirectStandardOutput = true, UseShellExecute = false
            };
            start.Environment["WELSANEX_PREFERENCES"] = preferences;
            using var host = Process.Start(start);
            var screen = host.StandardOutput.ReadToEndAsync();
            host.StandardInput.Write(Login + script + "quit\n");
            host.StandardInput.Close();
            if (!host.WaitForExit(90000)) host.Kill(true);
            File.Delete(preferences);
            return screen.Result.Substring(screen.Result.IndexOf("> tap NEW ORDER"));
        }

        [Fact]
        public void B1_NewOrderListsTheOrderTypesAndTakeOutOpensOrderEntry()
        {
            var screen = Run("tap NEW ORDER\nshow\ntap #4\nwait 2000\n");
            Assert.Contains("=== SELECT THE ORDER TYPE ===", screen);
            Assert.Contains("| Dine In", screen);
            Assert.Contains("| Take Out", screen);
            Assert.Contains("| Delivery", screen);
            Assert.Contains("NEW Take Out ORDER", screen.Substring(screen.IndexOf("=== OrderEntryPage ===")));
        }

        [Fact]
        public void B2_DineInShowsTheRoomAndAFreeTableStartsADineInOrder()
        {
            var screen = Run("tap NEW ORDER\ntap #2\nwait 2000\nshow\ntap #1\nwait 2000\n");
            Assert.Contains("=== SELECT THE TABLE ===", screen);
            Assert.Contains("button: Main Room", screen);
            Assert.Contains("NEW Dine In ORDER", screen.Substring(screen.IndexOf("=== OrderEntryPage ===")));
        }
    }
}
