/*
 * Seeds an open dine-in order straight into the database and drives the host to recall it from the
 * seating chart, then submit, print, cancel, split or combine it. It checks the screen text, the
 * order and detail rows read back through the client, and the files the print server writes. Each
 * test in SendSplitTests seeds its own table (1 to 5), so tests sharing one database do not see
 * each other's orders. CombineOrdersTests uses its own fixture, and so its own database, and
 * reuses SeedOrder, Run and Printed from here.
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
    /// The send and split jobs from the program's start: an open dine-in order (Wings for guest 1,
    /// Burger and Soda for guest 2, 22.97 before tax) stands at a table; the host recalls it from the
    /// seating chart (button #n is table 7-n) and works on it. Printed tickets and receipts are read
    /// from the printer stand-in's folder.
    /// </summary>
    public class SendSplitTests : IClassFixture<RunningDataService>
    {
        /// <summary>
        /// The shared data service, reached through its client and its folder.
        /// </summary>
        readonly RunningDataService service;

        public SendSplitTests(RunningDataService service) => this.service = service;

        /// <summary>Puts the order at the table (its taxes not yet worked out) and returns its id.</summary>
        internal static int SeedOrder(RunningDataService service, int table)
        {
            // The client runs raw SQL inserts as well as the reads that look the new order up
            // again.
            var client = service.Client;
            // The subtotal 22.97 is 8.99 + 11.99 + 1.99; Tax1 is left out, so the order has no tax
            // until the app saves it.
            Assert.Equal(1, client.SQLExecute("INSERT INTO Tickets (UserId, OrderTypeId, SeatingChartId, Guests, Subtotal, Settled, Void, Archived, CheckIn, TimeDateStamp) VALUES (1, 1, " + table + ", 2, 22.97, 0, 0, 0, 0, GETDATE())").Result);
            // Single() requires exactly one open order at the table, so a table may be seeded only
            // once per database.
            var id = client.GetTableInUseOrders(table, 25, 1, true).Result.Single().Order.OrderId.Value;
            // The prep digit leads the PrepPrinters flags: "1" for Wings and Burger, "0" for Soda,
            // which E1 sees as two "(1) " lines on the kitchen ticket. ItemStatusID starts at 0
            // and E1 expects 1 after submit.
            foreach (var (item, name, price, guest, prep) in new[] { (1, "Wings", "8.99", 1, "1"), (3, "Burger", "11.99", 2, "1"), (5, "Soda", "1.99", 2, "0") })
                Assert.Equal(1, client.SQLExecute("INSERT INTO TicketDetails (TicketId, ItemTypeId, ItemId, Price, TaxRateId, Quantity, GuestId, PrepPrinters, PrepText, ItemName, ItemStatusID, UserId, LabelPrinters, ItemNotes, GuestName, RemovedItemReasonId, MiscPrinterId, CompUserId, LineDiscountUserId, PriceChangeUserId, VoidUserId) " +
                    $"VALUES ({id}, 1, {item}, {price}, 1, 1, {guest}, '{prep}00000000000', '{name}', '{name}', 0, 1, '00000', '', '', 0, 0, 0, 0, 0, 0)").Result);
            // The id is the one the data service assigned, read back from the table lookup.
            return id;
        }

        /// <summary>
        /// Seating chart buttons count down from the table: table 1 is #6 and table 5 is #2.
        /// </summary>
        internal static string Run(RunningDataService service, int table, string script) =>
            OrderStartTests.RunAt(new Uri(service.BaseAddress).Port, $"tap NEW ORDER\ntap #2\nwait 1000\ntap #{7 - table}\nwait 1500\n" + script);

        /// <summary>What the printer stand-in printed for the document, waiting for the print server's next round.</summary>
        internal static string Printed(RunningDataService service, string document)
        {
            // Checks up to 20 times, sleeping 250 ms after each miss (about 5 s in all).
            for (var i = 0; i < 20; i++, Thread.Sleep(250))
                if (Directory.Exists(Path.Combine(service.Folder, "Printers")) && Directory.GetFiles(Path.Combine(service.Folder, "Printers"), "*_" + document + "_*").FirstOrDefault() is string file)
                    return File.ReadAllText(file);
            // Returns null when nothing was printed in time; callers assert NotNull.
            return null;
        }

        [Fact]
        public void E1_SubmitSavesTheOrderAndPrintsItsKitchenTicket()
        {
            var id = SeedOrder(service, 1);
            var screen = Run(service, 1, "tap RECALL\nwait 3000\ntap SUBMIT\nwait 1000\nshow\ntap CONTINUE\nwait 2500\n");
            Assert.Contains("SUBMIT ORDER ?", screen);
            Assert.Contains("=== MainPage ===", screen.Substring(screen.IndexOf("> tap CONTINUE")));
            var order = service.Client.GetOrder(id).Result;
            Assert.Equal(22.97, order.Subtotal.Value, 2);
            // 1.84 is the line taxes 0.72 + 0.96 + 0.16, computed when the order is saved.
            Assert.Equal(1.84, order.Tax1.Value, 2);
            // All three lines move from status 0 to 1 on submit.
            Assert.Equal(new int?[] { 1, 1, 1 }, service.Client.GetOrderDetails(id, 25, false, "").Result.Select(x => x.ItemStatusID));
            var ticket = Printed(service, "Prep-Order-" + id);
            Assert.NotNull(ticket);
            Assert.Equal(2, ticket.Split('\n').Count(line => line.StartsWith("(1) ")));
        }

        [Fact]
        public void E2_TheReceiptButtonTurnsPrintingOnAndSubmitPrintsTheGuestCheck()
        {
            var id = SeedOrder(service, 2);
            var screen = Run(service, 2, "tap RECALL\nwait 2500\ntap NORECEIPT\nwait 300\nshow\ntap SUBMIT\nwait 500\ntap CONTINUE\nwait 2500\n");
            // Tapping NORECEIPT turns the button's label to PRINT.
            Assert.Contains("| PRINT", screen.Substring(screen.IndexOf("> tap NORECEIPT")));
            var receipt = Printed(service, "Customer-Receipt-" + id);
            Assert.NotNull(receipt);
            Assert.Contains("Order #" + id, receipt);
            Assert.Contains("1 Burger", receipt);
            Assert.Matches(@"Subtotal:\s+\D*22\.97", receipt);
            // 24.81 is 22.97 plus tax 1.84.
            Assert.Matches(@"Total:\s+\D*24\.81", receipt);
        }

        [Fact]
        public void E3_CancelAsksFirstThenReturnsToTheMainPageWithoutSaving()
        {
            var id = SeedOrder(service, 3);
            var screen = Run(service, 3, "tap RECALL\nwait 2500\ntap CANCEL\nwait 300\ntap RETURN TO ORDER\nwait 300\ntap CANCEL\nwait 300\ntap CANCEL ORDER\nwait 1500\n");
            Assert.Contains("CANCEL ORDER CONFIRMATION TEXT", screen);
            // RETURN TO ORDER leaves the order lines on screen.
            Assert.Contains("1  Burger", screen.Substring(screen.IndexOf("> tap RETURN TO ORDER")));
            Assert.Contains("=== MainPage ===", screen.Substring(screen.IndexOf("> tap CANCEL ORDER")));
            // The order was never saved, so Tax1 stays unset, which GetValueOrDefault reads as 0.
            Assert.Equal(0, service.Client.GetOrder(id).Result.Tax1.GetValueOrDefault());
        }

        [Fact]
        public void F1_F2_SplitOffersItsMethodsAndSplitEvenDividesTheCheckThreeWays()
        {
            var id = SeedOrder(service, 4);
            var screen = Run(service, 4, "tap SPLIT\nwait 2500\ntap SPLIT EVEN\nwait 500\ntap #2\nwait 300\ntap NORECEIPT\nwait 300\ntap #4\nwait 2500\n");
            var methods = screen.Substring(screen.IndexOf("=== SELECT THE SPLIT METHOD ==="));
            Assert.Contains("| SPLIT EVEN", methods);
            Assert.Contains("| SPLIT BY GUEST", methods);
            // The number picker lists 3 as a choice.
            Assert.Contains("      3\n", screen.Substring(screen.IndexOf("=== SELECT THE NUMBER OF TIMES TO SPLIT THE ORDER ===")));
            Assert.Equal(3, service.Client.GetOrder(id).Result.Split.GetValueOrDefault());
            var receipt = Printed(service, "Customer-Receipt-" + id);
            Assert.NotNull(receipt);
            // 7.66 is 22.97 / 3 = 7.657 rounded; the order was split without being recalled first.
            Assert.Matches(@"Total:\s+\D*7\.66", receipt);
        }

        [Fact]
        public void F4_SplitByGuestSavesAnOrderForEachGuestVoidsTheOriginalAndReturnsToTheMainPage()
        {
            var id = SeedOrder(service, 5);
            var screen = Run(service, 5, "tap SPLIT\nwait 2500\ntap SPLIT BY GUEST\nwait 1000\ntap SUBMIT\nwait 3000\n");
            var submitted = screen.Substring(screen.IndexOf("> tap SUBMIT"));
            Assert.Contains("[snackbar] SPLIT ORDER STATUS: OK", submitted);
            Assert.Contains("=== MainPage ===", submitted);
            var original = service.Client.GetOrder(id).Result;
            Assert.True(original.Void);
            // The voided original keeps a Split value of 1.
            Assert.Equal(1, original.Split.GetValueOrDefault());
            var orders = service.Client.GetTableInUseOrders(5, 25, 1, true).Result.OrderBy(o => o.Order.OrderId).ToList();
            // Guest 1 has Wings 8.99; guest 2 has Burger 11.99 + Soda 1.99 = 13.98.
            Assert.Equal(new[] { 8.99, 13.98 }, orders.Select(o => Math.Round(o.Order.Subtotal.Value, 2)));
            // 0.72 is the Wings tax; 1.12 is 0.96 + 0.16.
            Assert.Equal(new[] { 0.72, 1.12 }, orders.Select(o => Math.Round(o.Order.Tax1.Value, 2)));
            Assert.Equal(new[] { 1, 2 }, orders.Select(o => o.OrderDetails.Count));
        }
    }

    /// <summary>Combining orders on its own database, where only the two orders to combine are open.</summary>
    public class CombineOrdersTests : IClassFixture<RunningDataService>
    {
        /// <summary>
        /// A fixture of its own, so the combine list holds only the two orders seeded here.
        /// </summary>
        readonly RunningDataService service;

        public CombineOrdersTests(RunningDataService service) => this.service = service;

        [Fact]
        public void F5_CombineMovesTheChosenOrderIntoThisOneAndPrintsItsReceipt()
        {
            // Tables 1 and 2 are free on this database, so each lookup in SeedOrder finds exactly
            // one order.
            var id = SendSplitTests.SeedOrder(service, 1);
            var other = SendSplitTests.SeedOrder(service, 2);
            // #2 selects the other order from the combine list.
            var screen = SendSplitTests.Run(service, 1, "tap COMBINE\nwait 2500\nshow\ntap #2\nwait 1500\ntap NORECEIPT\nwait 300\ntap COMBINE\nwait 3000\n");
            Assert.Contains("=== SELECT THE ORDERS TO COMBINE WITH ORDER # " + id + " ===", screen);
            Assert.Contains("TABLE 2", screen);
            var combined = service.Client.GetOrder(other).Result;
            Assert.True(combined.Void);
            Assert.Empty(service.Client.GetOrderDetails(other, 25, false, "").Result);
            // 45.94 is two orders of 22.97.
            Assert.Equal(45.94, service.Client.GetOrder(id).Result.Subtotal.Value, 2);
            // The 3 lines of each order end up on the kept order.
            Assert.Equal(6, service.Client.GetOrderDetails(id, 25, false, "").Result.Count());
            var receipt = SendSplitTests.Printed(service, "Customer-Receipt-" + id);
            Assert.NotNull(receipt);
            // 49.62 is 45.94 plus twice the 1.84 tax.
            Assert.Matches(@"Total:\s+\D*49\.62", receipt);
        }
    }
}
