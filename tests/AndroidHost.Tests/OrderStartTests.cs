using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The jobs that start an order, from the program's start: the app runs in its host (a child process) on a typed
    /// script, logged in with PIN 1234, against one data service over a fresh store database.
    /// </summary>
    public class OrderStartTests : IClassFixture<RunningDataService>
    {
        const string Login = "wait 4000\ntap 1\ntap 2\ntap 3\ntap 4\ntap OK\nwait 2500\n";
        readonly int port;

        public OrderStartTests(RunningDataService service) => port = new Uri(service.BaseAddress).Port;

        string Run(string script) => RunAt(port, script);

        /// <summary>Runs the host on the script after logging in (with more saved preferences, as JSON members, and variables of the host's environment, if given); returns what it printed from the first New Order tap on.</summary>
        internal static string RunAt(int port, string script, string morePreferences = "", System.Collections.Generic.IDictionary<string, string> environment = null)
        {
            var preferences = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".json");
            File.WriteAllText(preferences, $"{{\"DataServiceIp\":\"127.0.0.1\",\"DataServicePort\":\"{port}\"{morePreferences}}}");
            var start = new ProcessStartInfo("dotnet", Path.Combine(AppContext.BaseDirectory, "AndroidHost.dll"))
            {
                RedirectStandardInput = true, RedirectStandardOutput = true, UseShellExecute = false
            };
            start.Environment["WELSANEX_PREFERENCES"] = preferences;
            foreach (var variable in environment ?? new System.Collections.Generic.Dictionary<string, string>())
                start.Environment[variable.Key] = variable.Value;
            using var host = Process.Start(start);
            var screen = host.StandardOutput.ReadToEndAsync();
            host.StandardInput.Write(Login + script + "quit\n");
            host.StandardInput.Close();
            if (!host.WaitForExit(90000)) host.Kill(true);
            File.Delete(preferences);
            return screen.Result.Substring(screen.Result.IndexOf("> tap NEW ORDER"));
        }

        [Fact]
        public async Task B1_NewOrderListsTheOrderTypesAndTakeOutOpensOrderEntryWithTheNameTyped()
        {
            // The host is an Android device to the app: a Shopify type shows the glyph that the code gives it on Android.
            await new HttpClientAPI.Repository($"http://127.0.0.1:{port}/api/").SQLExecute("INSERT INTO OrderTypes (OrderTypeId, OrderType, ButtonPosition, Disable, QSCustomerNamePrompt) VALUES (4, 'Shopify', 4, 0, 0)");
            // The settle button shows without the settings page having been opened; the name prompt is then #22.
            var screen = Run("tap NEW ORDER\nshow\ntap #4\nwait 2000\ntype 22 Bob\ntap OK\nwait 500\n");
            Assert.Contains("=== SELECT THE ORDER TYPE ===", screen);
            Assert.Contains("| Dine In", screen);
            Assert.Contains("| Take Out", screen);
            Assert.Contains("| Delivery", screen);
            Assert.Contains("\uF290 | Shopify", screen);
            var order = screen.Substring(screen.LastIndexOf("=== OrderEntryPage ==="));
            Assert.Matches(@"NEW Take Out ORDER\s+Bob\s", order);
            Assert.Contains("button: SETTLE", order);
        }

        [Fact]
        public void B2_DineInShowsTheRoomAndAFreeTableStartsADineInOrder()
        {
            var screen = Run("tap NEW ORDER\ntap #2\nwait 2000\nshow\ntap #1\nwait 2000\n");
            Assert.Contains("=== SELECT THE TABLE ===", screen);
            Assert.Contains("button: Main Room", screen);
            Assert.Matches(@"\] button: 1\r?\n", screen);
            Assert.Contains("NEW Dine In ORDER", screen.Substring(screen.IndexOf("=== OrderEntryPage ===")));
        }

        [Fact]
        public void C1_AnUnknownPhoneNumberOffersANewCustomerWhoIsThenFoundByThatNumber()
        {
            var added = Run("tap NEW ORDER\ntap #6\nwait 1000\ntype 1 5557654321\ntap #2\nwait 2000\n");
            Assert.Contains("=== CustomerInfoFieldsPage ===", added);
            var found = Run("tap NEW ORDER\ntap #6\nwait 1000\ntype 1 5557654321\nwait 1500\nshow\n");
            Assert.Contains("item: 5557654321", found);
        }

        [Fact]
        public void B5_ChoosingAFoundCustomerStartsADeliveryOrderForThem()
        {
            Run("tap NEW ORDER\ntap #6\nwait 1000\ntype 1 5553334444\ntap #2\nwait 2000\n");
            var screen = Run("tap NEW ORDER\ntap #6\nwait 1000\ntype 1 5553334444\nwait 1500\ntap #5\nwait 2000\n");
            var order = screen.Substring(screen.IndexOf("=== OrderEntryPage ==="));
            Assert.Contains("NEW Delivery ORDER", order);
            Assert.Contains("555-333-4444", order);
        }
    }

    /// <summary>An occupied table on its own database, where every table of the seeded room has an open order.</summary>
    public class OccupiedTableTests : IClassFixture<RunningDataService>
    {
        readonly RunningDataService service;

        public OccupiedTableTests(RunningDataService service) => this.service = service;

        [Fact]
        public void B4_AnOccupiedTableOffersItsActionsAndRecallOpensItsOrder()
        {
            for (var table = 1; table <= 6; table++)
                Assert.Equal(1, service.Client.SQLExecute("INSERT INTO Tickets (UserId, OrderTypeId, SeatingChartId, Subtotal, Settled, Void, Archived, CheckIn, TimeDateStamp) VALUES (1, 1, " + table + ", 12.5, 0, 0, 0, 0, GETDATE())").Result);
            var screen = OrderStartTests.RunAt(new Uri(service.BaseAddress).Port, "tap NEW ORDER\ntap #2\nwait 1000\ntap #1\nwait 1500\nshow\ntap RECALL\nwait 2000\n");
            Assert.Contains("1 ORDER - 0 GUESTS", screen);
            foreach (var action in new[] { "START NEW", "RECALL", "TRANSFER", "SPLIT", "COMBINE", "VOID" })
                Assert.Contains("button: " + action, screen);
            Assert.Contains("Dine In ORDER ", screen.Substring(screen.IndexOf("=== OrderEntryPage ===")));
        }
    }

    /// <summary>A table's status on its own database, where every table of the seeded room has one open order.</summary>
    public class TableStatusTests : IClassFixture<RunningDataService>
    {
        readonly RunningDataService service;

        public TableStatusTests(RunningDataService service) => this.service = service;

        [Fact]
        public void B3_AnOccupiedTableOffersTheStatusesAndTheOneTappedIsSaved()
        {
            for (var table = 1; table <= 6; table++)
                service.Client.SQLExecute("INSERT INTO Tickets (UserId, OrderTypeId, SeatingChartId, Subtotal, Settled, Void, Archived, CheckIn, TimeDateStamp) VALUES (1, 1, " + table + ", 12.5, 0, 0, 0, 0, GETDATE())").Wait();
            // Tables 1-6, the order, six actions, then each status as an item and its button: Dirty's button is #21.
            var screen = OrderStartTests.RunAt(new Uri(service.BaseAddress).Port, "tap NEW ORDER\ntap #2\nwait 1000\ntap #1\nwait 1500\nshow\ntap #21\nwait 1500\n");
            foreach (var status in new[] { "Available", "Seated", "Check Presented", "Dirty", "Reserved" })
                Assert.Contains("button: " + status, screen);
            Assert.Contains("[21] button: Dirty", screen);
            Assert.Single(Enumerable.Range(1, 6), table => service.Client.GetTableStatus(table).Result == 7);
        }
    }

    /// <summary>An occupied table on its own database, where every table of the seeded room has two open orders.</summary>
    public class TableOrdersTests : IClassFixture<RunningDataService>
    {
        readonly RunningDataService service;

        public TableOrdersTests(RunningDataService service) => this.service = service;

        [Fact]
        public void B4_ATablesOrdersAreListedAndTheChosenOneIsTransferredSplitCombinedOrVoided()
        {
            for (var table = 1; table <= 6; table++)
                for (var user = 1; user <= 2; user++)
                    service.Client.SQLExecute("INSERT INTO Tickets (UserId, OrderTypeId, SeatingChartId, Subtotal, Settled, Void, Archived, CheckIn, TimeDateStamp) VALUES (" + user + ", 1, " + table + ", 12.5, 0, 0, 0, 0, GETDATE())").Wait();
            const string table1 = "tap #2\nwait 1000\ntap #1\nwait 1500\n";
            var screen = OrderStartTests.RunAt(new Uri(service.BaseAddress).Port, "tap NEW ORDER\n" + table1 + "show\ntap #17\nwait 500\ntap TRANSFER\nwait 2000\nback\nwait 1000\n"
                + table1 + "tap SPLIT\nwait 1500\nback\nwait 1000\n" + table1 + "tap COMBINE\nwait 1500\nback\nwait 1000\n" + table1 + "tap VOID\nwait 1500\n");
            var second = System.Text.RegularExpressions.Regex.Match(screen, @"\[17\] button: ORDER  # (\d+)").Groups[1].Value;
            Assert.Contains("2 ORDERS - 0 GUESTS", screen);
            Assert.Matches(@"TRANSFER ?THE ?ORDER " + second, screen);
            Assert.Contains("=== SELECT THE SPLIT METHOD ===", screen);
            Assert.Contains("=== SELECT THE ORDERS TO COMBINE WITH ORDER #", screen);
            Assert.Contains("item: CUSTOMER CHANGED MIND", screen);
        }
    }
}
