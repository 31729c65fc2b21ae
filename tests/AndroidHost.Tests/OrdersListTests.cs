/*
 * Runs the app host through View Orders scripts against one shared data service fixture, checking
 * the screen text it prints, the files the print server writes and the rows the data service then
 * holds. The first test instance for a fixture seeds the database and starts a card terminal web
 * host at a random loopback address, which it registers as a device. Later instances skip this
 * through the static lock and the seeded check, because xUnit builds a new class instance for
 * every test. Each test slices the host output between command echoes ("> command") with After and
 * Substring. I2, I4, I5 and I6 each change a different order (4, 3, a table order and 5), so the
 * orders I1 and I3 look at stay as seeded.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The orders list jobs from the program's start: the manager (PIN 1234) opens View Orders in the host,
    /// against one data service (and one card terminal) whose database holds these open orders: 1
    /// the manager's Take Out for Alice (Wings, Soda; sent to the kitchen, paid by card), 2 and 5 the
    /// server's Dine Ins for Bob and Eve (Burger), 3 and 4 the manager's Take Outs for Carol and Dana
    /// (Nachos; Carol's takes 2 of the 40 Tomatoes in stock), and from 6 on one of the manager's Dine
    /// In orders at each table; a server Abe, first of the users by name, takes transfers.
    /// </summary>
    public class OrdersListTests : IClassFixture<RunningDataService>
    {
        /// <summary>
        /// Guards the one-time seed, since the static fields below are shared by every instance of
        /// the class.
        /// </summary>
        static readonly object seeding = new object();
        /// <summary>
        /// The fixture the seed last ran against; a different fixture (another database) is seeded
        /// again.
        /// </summary>
        static RunningDataService seeded;
        /// <summary>
        /// Static so the terminal host outlives each test instance; it is stopped and replaced
        /// whenever a new fixture is seeded.
        /// </summary>
        static Microsoft.AspNetCore.Builder.WebApplication terminal;
        /// <summary>
        /// The literal TicketId values in the detail rows assume the five Tickets inserts get ids 1
        /// to 5 in the order listed, which is why Dana's and Eve's tickets come after Carol's rows.
        /// Carol's Nachos line sets InventoryAdjust, and the assignment row ties item 2 to 2 units
        /// of inventory item 1; I4 depends on both. Abe is added with UserId 50, which I5 checks as
        /// the new owner.
        /// </summary>
        static readonly string[] Seed =
        {
            "INSERT INTO Tickets (UserId, OrderTypeId, CustomerName, Guests, Subtotal, Tax1, Settled, Void, Archived, CheckIn, TimeDateStamp, OrderStarted) VALUES (1, 2, 'Alice', 1, 10.98, 0.88, 0, 0, 0, 0, GETDATE(), GETDATE())",
            "INSERT INTO Tickets (UserId, OrderTypeId, CustomerName, Guests, Subtotal, Tax1, Settled, Void, Archived, CheckIn, TimeDateStamp, OrderStarted) VALUES (2, 1, 'Bob', 2, 11.99, 0.96, 0, 0, 0, 0, GETDATE(), GETDATE())",
            "INSERT INTO Tickets (UserId, OrderTypeId, CustomerName, Guests, Subtotal, Tax1, Settled, Void, Archived, CheckIn, TimeDateStamp, OrderStarted) VALUES (1, 2, 'Carol', 1, 7.49, 0.6, 0, 0, 0, 0, GETDATE(), GETDATE())",
            "INSERT INTO TicketDetails (TicketId, ItemTypeId, ItemId, ItemName, Price, Quantity, TaxRateId, Tax, TaxTotal, GuestId, UserId, ItemStatusID) VALUES (1, 1, 1, 'Wings', 8.99, 1, 1, 0.72, 0.72, 1, 1, 1)",
            "INSERT INTO TicketDetails (TicketId, ItemTypeId, ItemId, ItemName, Price, Quantity, TaxRateId, Tax, TaxTotal, GuestId, UserId, ItemStatusID) VALUES (1, 1, 5, 'Soda', 1.99, 1, 1, 0.16, 0.16, 1, 1, 1)",
            "INSERT INTO TicketDetails (TicketId, ItemTypeId, ItemId, ItemName, Price, Quantity, TaxRateId, Tax, TaxTotal, GuestId, UserId, ItemStatusID) VALUES (2, 1, 3, 'Burger', 11.99, 1, 1, 0.96, 0.96, 1, 2, 1)",
            "INSERT INTO TicketDetails (TicketId, ItemTypeId, ItemId, ItemName, Price, Quantity, TaxRateId, Tax, TaxTotal, GuestId, UserId, ItemStatusID, InventoryAdjust) VALUES (3, 1, 2, 'Nachos', 7.49, 1, 1, 0.6, 0.6, 1, 1, 1, 1)",
            "INSERT INTO InventoryItemAssignments (InventoryId, ItemId, ItemTypeId, Quantity) VALUES (1, 2, 1, 2)",
            "INSERT INTO Tickets (UserId, OrderTypeId, CustomerName, Guests, Subtotal, Tax1, Settled, Void, Archived, CheckIn, TimeDateStamp, OrderStarted) VALUES (1, 2, 'Dana', 1, 7.49, 0.6, 0, 0, 0, 0, GETDATE(), GETDATE())",
            "INSERT INTO TicketDetails (TicketId, ItemTypeId, ItemId, ItemName, Price, Quantity, TaxRateId, Tax, TaxTotal, GuestId, UserId, ItemStatusID) VALUES (4, 1, 2, 'Nachos', 7.49, 1, 1, 0.6, 0.6, 1, 1, 1)",
            "INSERT INTO Tickets (UserId, OrderTypeId, CustomerName, Guests, Subtotal, Tax1, Settled, Void, Archived, CheckIn, TimeDateStamp, OrderStarted) VALUES (2, 1, 'Eve', 1, 11.99, 0.96, 0, 0, 0, 0, GETDATE(), GETDATE())",
            "INSERT INTO TicketDetails (TicketId, ItemTypeId, ItemId, ItemName, Price, Quantity, TaxRateId, Tax, TaxTotal, GuestId, UserId, ItemStatusID) VALUES (5, 1, 3, 'Burger', 11.99, 1, 1, 0.96, 0.96, 1, 2, 1)",
            "INSERT INTO PrepTickets (TicketId, PrepPrinterId, PrepText, IsPrinted) VALUES (1, 1, 'Wings', 1)",
            "INSERT INTO CreditCardTransactions (TicketId, BarTabId, TransactionTypeId, TxAmount, Gratuity, CashBack, TroutD, TxResult, TxAuthNo, TxReference, Card4, CardIssuer, CardMember, Swiped, UserId, Void, TimeDateStamp) VALUES (1, 0, 1, 11.86, 0, 0, 0, 'Approved', '123456', '1', '1111', 'VISA', 'ALICE', 1, 1, 0, GETDATE())",
            "INSERT INTO OrderNotes (TicketId, Note, PrinterId, IsReceived) VALUES (1, '---signature-slip---VISA 1111 11.86', 1, 1)",
            "INSERT INTO Users (UserId, FirstName, LastName, LoginId, UserName, LoginPassword, PermissionId, LanguageId, Disable, TimeClockMandatory) VALUES (50, 'Abe', 'Able', 5050, 'abe', 'abe', 2, 1, 0, 0)",
        };

        /// <summary>
        /// The shared fixture; its Client and Folder are used for seeding, checks and printed
        /// files.
        /// </summary>
        readonly RunningDataService service;
        /// <summary>
        /// The host is pointed at the data service by port alone, through OrderStartTests.RunAt.
        /// </summary>
        readonly int port;

        public OrdersListTests(RunningDataService service)
        {
            this.service = service;
            port = new Uri(service.BaseAddress).Port;
            lock (seeding)
            {
                // Already seeded for this fixture: nothing more to do.
                if (seeded == service) return;
                // Appends six dine-in orders (user 1, subtotal 5) at SeatingChartId 1 to 6, which
                // take ticket ids from 6 on. Each insert must report exactly one affected row, or
                // the assertion fails the constructor and the test.
                foreach (var sql in Seed.Concat(Enumerable.Range(1, 6).Select(table =>
                    "INSERT INTO Tickets (UserId, OrderTypeId, SeatingChartId, Subtotal, Settled, Void, Archived, CheckIn, TimeDateStamp, OrderStarted) VALUES (1, 1, " + table + ", 5, 0, 0, 0, 0, GETDATE(), GETDATE())")))
                    Assert.Equal(1, service.Client.SQLExecute(sql).Result);
                // The card terminal stand-in at a loopback address of its own, the store's device 1.
                terminal?.StopAsync().Wait();
                var address = "127.0.0." + new Random().Next(2, 250);
                // The chosen address reaches the terminal host as a command-line configuration
                // value under CardTerminal:Address.
                terminal = CardTerminal.CardTerminalHost.Build(new[] { "--CardTerminal:Address=" + address });
                // Waited synchronously because a constructor cannot await.
                terminal.StartAsync().Wait();
                // The device row carries the same address, so the settlement in I6 reaches the
                // host just started.
                Assert.Equal(1, service.Client.SQLExecute("INSERT INTO DCDirectDevices (SerialNumber, Description, IpAddress, SecureDeviceId, DeviceType) VALUES ('T1', 'Counter terminal', '" + address + "', 'CloudEMV2', 0)").Result);
                // Set last, after every insert and the terminal start have succeeded.
                seeded = service;
            }
        }

        /// <summary>Logs in, opens View Orders and runs the script; returns what the host printed from there on.</summary>
        string RunOrders(string script) => OrderStartTests.RunAt(port, "tap NEW ORDER\nback\ntap VIEW ORDERS\nwait 2000\n" + script);

        /// <summary>
        /// Returns the output from the first echo of "&gt; command" onward, so a command typed
        /// several times (such as "show") matches its first use. A missing command gives IndexOf
        /// -1, and Substring then throws.
        /// </summary>
        static string After(string screen, string command) => screen.Substring(screen.IndexOf("> " + command));

        /// <summary>The documents the print server printed under this name (its middle part), once one is there.</summary>
        string Printed(string document)
        {
            // The print server writes each printed document as a file into this folder under the
            // fixture's folder.
            var printers = Path.Combine(service.Folder, "Printers");
            // Polls up to 20 times at 250 ms (about 5 s) until the folder exists and holds a file
            // matching "*document_*".
            for (var i = 0; i < 20 && !(Directory.Exists(printers) && Directory.GetFiles(printers, "*" + document + "_*").Any()); i++) Thread.Sleep(250);
            // Joins the text of every matching file; a pattern with its own wildcard, such as
            // "Signature-Slip*", becomes "*Signature-Slip*_*".
            return string.Concat(Directory.GetFiles(printers, "*" + document + "_*").Select(File.ReadAllText));
        }

        [Fact]
        public void I1_ViewOrdersListsMineOrAllSortsFiltersAndLooksUpByNumber()
        {
            // The script shows the user's own orders, toggles MY ORDERS to all orders, taps SORT,
            // types "dine in" and then "alice" into field 6, and finally looks up order number 2
            // through field 12.
            var screen = RunOrders("show\ntap MY ORDERS\nwait 1500\nshow\ntap SORT\nwait 1500\nshow\ntype 6 dine in\nshow\ntype 6 alice\ntap LOOKUP\ntype 12 2\ntap SEARCH\nwait 1500\nshow\n");
            var mine = After(screen, "show");
            // Cuts the first view off at the next command, so the checks see only the user's own
            // orders.
            mine = mine.Substring(0, mine.IndexOf("> tap MY ORDERS"));
            Assert.Contains("OPEN | Take Out ORDER 1 | ", mine);
            Assert.Contains("| Mary Manager | TOTAL ", mine);
            // 11.86 is Alice's subtotal 10.98 plus tax 0.88.
            Assert.Contains("11.86 | STARTED ", mine);
            // Bob's order belongs to the server (UserId 2), so it is absent from the manager's own
            // list.
            Assert.DoesNotContain("ORDER 2 |", mine);
            var all = After(screen, "tap MY ORDERS");
            all = all.Substring(0, all.IndexOf("> tap SORT"));
            Assert.Contains("| Sam Server | TOTAL ", all);
            // Before SORT, the lower order id comes first.
            Assert.True(all.IndexOf("Take Out ORDER 1 |") < all.IndexOf("Dine In ORDER 2 |"), "oldest first");
            var sorted = After(screen, "tap SORT");
            sorted = sorted.Substring(0, sorted.IndexOf("> type 6 dine in"));
            Assert.True(sorted.IndexOf("Dine In ORDER 2 |") < sorted.IndexOf("Take Out ORDER 1 |"), "newest first");
            var dineIn = After(screen, "type 6 dine in");
            dineIn = dineIn.Substring(0, dineIn.IndexOf("> type 6 alice"));
            Assert.Contains("Dine In ORDER 2 |", dineIn);
            Assert.DoesNotContain("ORDER 1 |", dineIn);
            // After tapped by number, the lookup lists order 2 alone.
            var lookedUp = After(screen, "tap SEARCH");
            Assert.Contains("1 ORDERS", lookedUp);
            Assert.Contains("Dine In ORDER 2 |", lookedUp);
            Assert.DoesNotContain("ORDER 1 |", lookedUp);
        }

        [Fact]
        public void I2_RecallOpensTheOrderWithItsItemsAndTotalAndSavesItAgainEdited()
        {
            // Filters on dana, selects a row with #8 and recalls it, then adds a misc item named
            // Extra Sauce at 1.50 before submitting.
            var screen = RunOrders("type 6 dana\ntap #8\ntap RECALL\nwait 3000\nshow\n" +
                                   "tap MISC\nwait 1000\ntype 1 Extra Sauce\ntype 2 1.50\ntap #4\ntap ADD TO ORDER\nwait 1500\nshow\ntap SUBMIT\nwait 1000\ntap CONTINUE\nwait 3000\n");
            var recalled = After(screen, "show");
            Assert.Contains("Take Out ORDER 4", recalled);
            Assert.Matches(@"1  Nachos +\S*7\.49", recalled);
            // 8.09 is Nachos 7.49 plus tax 0.60.
            Assert.Contains("8.09", recalled);
            var edited = After(screen, "tap ADD TO ORDER");
            Assert.Matches(@"1  Extra Sauce +\S*1\.50", edited);
            // 7.49 + 1.50 = 8.99, and with tax 0.72 that gives 9.71.
            Assert.Contains("9.71", edited);
            Assert.Contains("=== MainPage ===", After(screen, "tap CONTINUE"));
            // The saved subtotal, compared to 2 decimals, includes the added misc item.
            Assert.Equal(8.99, service.Client.GetOrder(4).Result.Subtotal.Value, 2);
        }

        [Fact]
        public void I3_PrintReprintsTheReceiptKitchenTicketsAndSignatureSlipOfTheOrder()
        {
            // Opens the print choices for Alice's order and reprints the receipt, the kitchen
            // ticket and the signature slip.
            var screen = RunOrders("type 6 alice\ntap #8\ntap PRINT\nwait 1500\nshow\ntap RECEIPT\ntap PREP\ntap SIGNATURE SLIP\nwait 3000\n");
            Assert.Contains("PRINT CONFIRMATION", screen);
            var receipt = Printed("Customer-Receipt-1");
            Assert.Contains("Wings", receipt);
            // The reprinted receipt shows the seeded total of 11.86.
            Assert.Matches(@"Total: +\S*11\.86", receipt);
            Assert.Contains("REPRINT", Printed("Prep-Order-1"));
            Assert.Contains("COPY", Printed("Signature-Slip*"));
        }

        [Fact]
        public void I4_VoidWithAReasonVoidsTheOrderPrintsItGivesItsStockBackAndTakesItOffTheList()
        {
            // Selects Carol's order, taps VOID, picks a reason with #17 and answers YES before
            // confirming.
            var screen = RunOrders("type 6 carol\ntap #8\ntap VOID\nwait 1500\nshow\ntap #17\ntap YES\ntap VOID ORDER\nwait 2500\nshow\n");
            Assert.Contains("ORDER 3", After(screen, "show"));
            Assert.Contains("button: ENTERED IN ERROR", screen);
            // Once voided, order 3 no longer appears as a list row.
            Assert.DoesNotContain("ORDER 3 |", After(screen, "tap VOID ORDER"));
            var ticket = service.Client.GetOrder(3).Result;
            Assert.True(ticket.Void == true);
            Assert.Equal(2, ticket.VoidReasonId);
            // UserId 1 is the manager who logged in with PIN 1234.
            Assert.Equal(1, ticket.VoidUserId);
            // The voided order's receipt is printed.
            Assert.Contains("Nachos", Printed("Customer-Receipt-3"));
            // The data service's inventory run took the 2 Tomatoes, and YES gave them back.
            Assert.Equal(1, service.Client.SQLExecute("UPDATE InventoryUsage SET Archived = 0 WHERE QtyUsed = 2 AND TicketDetailsId IN (SELECT TicketDetailsId FROM TicketDetails WHERE TicketId = 3)").Result);
            // An affected count of 1 shows there is exactly one usage row of quantity 2 for order
            // 3's lines.
            Assert.Equal(40, service.Client.GetInventoryItemQuantityRemaining(1).Result);
        }

        [Fact]
        public void I5_TransferFromATableGivesItsOrderToTheServerChosenInTheList()
        {
            // Starts a new order, picks the first table and opens TRANSFER for its order, then
            // chooses Abe.
            var screen = OrderStartTests.RunAt(port, "tap NEW ORDER\ntap #2\nwait 1500\ntap #1\nwait 1500\ntap TRANSFER\nwait 1500\nshow\ntap Abe\nwait 2500\n");
            var choice = After(screen, "show");
            choice = choice.Substring(0, choice.IndexOf("> tap Abe"));
            Assert.Matches(@"button: \S* \| Abe", choice);
            // The logged-in manager is not offered as a transfer target.
            Assert.DoesNotMatch(@"button: \S* \| Mary", choice);
            var done = After(screen, "tap Abe");
            // The order id is read from the confirmation text, since the test does not know which
            // table order was picked.
            var orderId = int.Parse(System.Text.RegularExpressions.Regex.Match(done, @"ORDER TRANSFERRED\s+(\d+)").Groups[1].Value);
            Assert.Equal(50, service.Client.GetOrder(orderId).Result.UserId);
        }

        /// <summary>
        /// Passes a preferences fragment as RunAt's third argument, opening with a comma so it
        /// joins the preferences JSON.
        /// </summary>
        [Fact]
        public void I6_SettleCreditFromTheListPaysTheOrderOnTheCardTerminal()
        {
            // The tablet's card settings name DC Direct (11) and device 1; the settings editor,
            // opened once, shows them and the list then offers Settle Credit.
            var screen = OrderStartTests.RunAt(port, "tap NEW ORDER\nback\ntap SETTINGS\nwait 2000\nback\nwait 3000\ntap VIEW ORDERS\nwait 2000\n" +
                                               "tap MY ORDERS\nwait 1500\ntype 6 eve\ntap #8\nshow\ntap SETTLE CREDIT\nwait 2500\nshow\ntap SWIPE CARD\nwait 8000\n",
                                               ",\"CreditCardInterface\":\"11\",\"DCDirectDevice\":\"1\",\"CreditCardTransactionType\":\"1\",\"DCDirectMerchantId\":\"WELSANEX1\"");
            // Filtered on eve among the manager's toggled list, the list shows Eve's order 5.
            Assert.Contains("Dine In ORDER 5 |", After(screen, "show"));
            var settle = After(screen, "tap SETTLE CREDIT");
            Assert.Contains("=== SETTLE CREDIT ===", settle);
            // 12.95 is Eve's subtotal 11.99 plus tax 0.96.
            Assert.Matches(@"Total: \| \S*12\.95", settle);
            // The 8 s wait leaves time for the terminal host to answer the swipe.
            Assert.Contains("APPROVED", After(screen, "tap SWIPE CARD"));
            Assert.True(service.Client.GetOrder(5).Result.Settled == true);
        }
    }
}
