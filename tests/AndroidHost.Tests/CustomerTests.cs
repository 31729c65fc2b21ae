/*
 * Drives the Android host through scripted taps and typing against one running data service, then
 * checks both the printed screens and the store's data. Each test seeds the customers, orders or
 * settings it needs through the service client or plain SQL. It then runs a script with Run or
 * RunWithStandIn and reads the screen text, the service's answers, the database file through
 * Scalar, or the files written under the service's folder. The data service and its database are
 * shared by every test of the class, so later tests can see earlier rows; the phone numbers used
 * differ from test to test.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using DataService.Tests;
using Microsoft.AspNetCore.Builder;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The customer jobs from the program's start (OrderStartTests.RunAt): the customer screen of a
    /// delivery order (New Order, item 6) against one data service over a fresh store database;
    /// texts, maps and directions against Twilio's and Google's stand-in (stubs/TwilioGoogle).
    /// </summary>
    public class CustomerTests : IClassFixture<RunningDataService>
    {
        /// <summary>
        /// Opens a new order, picks order type 6 and waits 1.5 seconds for the customer screen;
        /// every test but C9 starts from it, directly or through FieldsOf.
        /// </summary>
        const string Delivery = "tap NEW ORDER\ntap #6\nwait 1500\n";
        readonly RunningDataService service;
        readonly int port;

        public CustomerTests(RunningDataService service)
        {
            this.service = service;
            // The host reaches the fixture's service by port alone, since RunAt takes only the
            // port.
            port = new Uri(service.BaseAddress).Port;
        }

        string Run(string script) => OrderStartTests.RunAt(port, script);

        /// <summary>A customer with this phone and street, saved through the service.</summary>
        int Customer(string phone, string street, string email = "")
        {
            // Blocks on .Result. The customer and their address detail take two calls, the second
            // needing the CustomerId the first returns; the id returned is the detail's, which
            // orders point at (C4 puts it in CustomerDetailsId).
            var saved = service.Client.SaveCustomer(new LormeTia.Customer { FirstName = "Al", LastName = "Dee", PhoneNumber = phone, Email = email, TaxExempt = false, CustomerSince = DateTime.Now }).Result;
            return service.Client.SaveCustomerDetail(new LormeTia.CustomerDetail { CustomerId = saved.CustomerId, Street = street }).Result.CustomerDetailsId;
        }

        /// <summary>Delivery, the customer found by phone, and their fields page (its edit button).</summary>
        static string FieldsOf(string phone) => Delivery + "type 1 " + phone + "\nwait 1500\ntap #4\nwait 2000\n";

        /// <summary>The first column of the first row that the query gives, from the store's database.</summary>
        object Scalar(string sql)
        {
            using var connection = new Microsoft.Data.Sqlite.SqliteConnection("Data Source=" + Path.Combine(service.Folder, "AmigoPosDB.db"));
            connection.Open();
            using var command = connection.CreateCommand();
            command.CommandText = sql;
            return command.ExecuteScalar();
        }

        /// <summary>
        /// Runs the host with Twilio's and Google's stand-in on a port of its own (texts written to
        /// the service's Sent folder); the requests that reach it are listed in asked.
        /// </summary>
        string RunWithStandIn(string script, List<string> asked)
        {
            var free = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            free.Start();
            var url = "http://127.0.0.1:" + ((System.Net.IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            var standIn = TwilioGoogle.TwilioGoogleService.Build(new[] { "--TwilioGoogle:Port=" + new Uri(url).Port, "--TwilioGoogle:SentFolder=" + Path.Combine(service.Folder, "Sent") });
            // Records each request's path and query, then passes it on; the lock guards the shared
            // list, since requests are handled on server threads.
            standIn.Use(async (context, next) => { lock (asked) asked.Add(context.Request.Path + context.Request.QueryString); await next(); });
            standIn.StartAsync().Wait();
            try
            {
                return OrderStartTests.RunAt(port, script, "", new Dictionary<string, string> { ["WELSANEX_TWILIO_URL"] = url + "/", ["WELSANEX_GOOGLE_URL"] = url });
            }
            finally
            {
                standIn.StopAsync().Wait();
            }
        }

        [Fact]
        public void C2_TheRecentCallsListTheCallerIdLogAndACallerOpensTheirCustomer()
        {
            // The caller-id row goes in through the service's SQL call, which must report 1
            // changed row. The list must show 5559876543 as 555-987-6543 and put the caller on
            // button 5, which the script taps.
            Assert.Equal(1, service.Client.SQLExecute("INSERT INTO CallerIdEntries (LogId, CallerIDLine, CallerIdPhone, CallerIdName, TimeDateStamp) VALUES (7, '1', '5559876543', 'JOHN CALLER', GETDATE())").Result);
            var screen = Run(Delivery + "show\ntap #5\nwait 2500\n");
            Assert.Contains("item: JOHN CALLER | 555-987-6543", screen);
            Assert.Contains("[5] button: JOHN CALLER", screen);
            // If the fields page never appears, IndexOf gives -1 and Substring throws, failing the
            // test; the raw number must be in that page's entry, not only in the list above it.
            Assert.Contains("entry: 5559876543", screen.Substring(screen.IndexOf("=== CustomerInfoFieldsPage ===")));
        }

        [Fact]
        public void C3_ANewCustomerIsSavedWithNameAndAddressAndTheAddressCanBeEdited()
        {
            // First run: phone into entry 1, tap #2, name into 2 and 3, street into 6, then
            // CONTINUE; the order entry page must show the name with the phone as 555-222-3333.
            var added = Run(Delivery + "type 1 5552223333\ntap #2\nwait 2000\ntype 2 Ann\ntype 3 Smith\ntype 6 12 Main St\ntap CONTINUE\nwait 2000\n");
            Assert.Contains("Ann Smith 555-222-3333", added.Substring(added.IndexOf("=== OrderEntryPage ===")));
            // Second run finds the same customer by phone; the list shown before #4 still holds
            // the old street, and entry 6 is then changed to 14 Elm St.
            var edited = Run(Delivery + "type 1 5552223333\nwait 1500\nshow\ntap #4\nwait 2000\ntype 6 14 Elm St\ntap CONTINUE\nwait 2000\n");
            Assert.Contains("item: Ann Smith | 5552223333 | 12 Main St", edited);
            // Single also proves the edit changed the one saved customer rather than adding a
            // second one with the same phone.
            var saved = service.Client.GetCustomersListSearchResultsByNameAndPhone("5552223333").Result.Single();
            Assert.Equal("14 Elm St", saved.Street);
        }

        [Fact]
        public void C4_TheHistoryListsTheCustomersOrdersAndReorderStartsOneWithItsItems()
        {
            var detailsId = Customer("5551112222", "5 Elm St");
            foreach (var name in new[] { "Burger", "Fries" })
            {
                // Two orders on the same customer detail, Burger saved before Fries, each a single
                // item at 18.
                var order = new LormeTia.Ticket { UserId = 1, TerminalId = 1, OrderTypeId = 3, CustomerDetailsId = detailsId, Guests = 1, Subtotal = 18, Tax1 = 0, CustomerName = "", Notes = "" };
                var item = new LormeTia.TicketDetail { Qty = 1, ItemName = name, PriceEach = 18, TaxRateId = 0, ItemType = LormeTia.Enums.eItemTypeId.RegularItem, ItemId = 3, GuestId = 1 };
                service.Client.SaveOrder(new LormeTia.SubmitOrderDTO { Order = order, OrderDetails = new List<LormeTia.TicketDetail> { item }, UserId = 1 }).Wait();
            }
            var screen = Run(FieldsOf("5551112222") + "tap ORDERS\nwait 1500\nshow\ntap REORDER\nwait 2500\nshow\n");
            var history = screen.Substring(screen.IndexOf("> show"));
            // Fries, saved last, must be listed before Burger.
            Assert.True(history.IndexOf("Fries") < history.IndexOf("Burger"), "the newest order first");
            Assert.Contains("18.00", history);
            // LastIndexOf picks the output of the second show, after REORDER: the new order must
            // hold Fries and not Burger.
            var reordered = screen.Substring(screen.LastIndexOf("> show"));
            Assert.Contains("=== OrderEntryPage ===", reordered);
            Assert.Contains("Fries", reordered);
            Assert.DoesNotContain("Burger", reordered);
        }

        [Fact]
        public void C5_BlockAsksTheReasonAndBlocksTheCustomer()
        {
            // The fields page has 16 targets (BLOCK last); the reason prompt is the 17th.
            var screen = Run(Delivery + "type 1 5556667777\ntap #2\nwait 2000\ntap BLOCK\nwait 1000\nshow\ntype 17 Bad checks\ntap OK\nwait 2000\n");
            Assert.Contains("ENTER THE REASON TO BLOCK THE CUSTOMER", screen);
            // The customer is found again by phone and read back, and must carry the blocked flag
            // and the typed reason.
            var detailsId = service.Client.GetCustomersListSearchResultsByNameAndPhone("5556667777").Result.Single().CustomerDetailsId;
            var customer = service.Client.GetCustomer(detailsId, false, false, "", "", "", 0).Result;
            Assert.True(customer.IsBlocked);
            Assert.Equal("Bad checks", customer.ReasonBlocked);
        }

        [Fact]
        public void C6_AHouseAccountIsOpenedPaidOnWithTheNumberPadAndItsStatementPrinted()
        {
            Customer("5553331111", "9 Bay St");
            // The number pad taps 2, 5, 0, 0 make 2500, which is saved as a 25.00 payment (the
            // Subtotal checked below); PRINT then writes the statement.
            var screen = Run(FieldsOf("5553331111") + "tap ACCOUNT\ntap NEW\nwait 2500\ntap PAYMENT\ntap 2\ntap 5\ntap 0\ntap 0\ntap SAVEPAYMENT\nwait 2500\nshow\ntap PRINT\nwait 1500\n");
            // The account is found through the customer's phone. A newly opened account must have
            // a 500 limit, and the payment must be the newest ticket.
            var accountId = Convert.ToInt32(Scalar("SELECT CustomerAccountId FROM CustomerAccounts WHERE CustomerId = (SELECT CustomerId FROM Customers WHERE PhoneNumber = '5553331111')"));
            Assert.Equal(500.0, Convert.ToDouble(Scalar("SELECT MaximumValue FROM CustomerAccounts WHERE CustomerAccountId = " + accountId)), 2);
            Assert.Equal(25.0, Convert.ToDouble(Scalar("SELECT Subtotal FROM Tickets WHERE TicketId = (SELECT MAX(TicketId) FROM Tickets)")), 2);
            // The screen shown after saving must list the payment as -25.00.
            Assert.Contains("-25.00", screen.Substring(screen.LastIndexOf("> show")));
            var printers = Path.Combine(service.Folder, "Printers");
            // The statement file may appear late, so the folder is polled up to 20 times, 250 ms
            // apart (5 seconds). Single then requires exactly one file for this account.
            for (var i = 0; i < 20 && !(Directory.Exists(printers) && Directory.GetFiles(printers, "*Customer-Account-#" + accountId + "_*").Any()); i++) Thread.Sleep(250);
            Assert.Contains("ACCOUNT LIMIT:", File.ReadAllText(Directory.GetFiles(printers, "*Customer-Account-#" + accountId + "_*").Single()));
        }

        [Fact]
        public void C7_AnEmailIsQueuedAndATextGoesThroughTwilio()
        {
            // Fills the store's Twilio settings by updating their existing rows; the number of
            // rows changed is not checked.
            foreach (var setting in new[] { ("TwilioAccountSid", "AC0123456789abcdef0123456789abcdef"), ("TwilioAuthToken", "secret"), ("TwilioPhoneNumber", "+15550001111") })
                service.Client.SQLExecute("UPDATE LocationSettingsStrings SET SettingValue = '" + setting.Item2 + "' WHERE SettingKey = '" + setting.Item1 + "'").Wait();
            Customer("5554443333", "7 King St", "kim@example.org");
            // The e-mail's subject and message are #17 and #18, as the text's message is.
            RunWithStandIn(FieldsOf("5554443333") + "tap EMAIL\ntype 17 Your order\ntype 18 On its way\ntap SENDEMAIL\nwait 1500\ntap SMS\nwait 1500\ntype 18 Ready at six\ntap SENDSMS\nwait 2500\n", new List<string>());
            // The e-mail is only queued: its row must exist with the typed subject and message and
            // IsSent = 0.
            Assert.Equal(1, Convert.ToInt32(Scalar("SELECT COUNT(*) FROM EmailMessages WHERE Email = 'kim@example.org' AND Subject = 'Your order' AND Message = 'On its way' AND IsSent = 0")));
            var sid = Convert.ToString(Scalar("SELECT Sid FROM SmsLog WHERE Phone = '5554443333' AND Message = 'Ready at six'"));
            Assert.Contains("To: +15554443333", File.ReadAllText(Path.Combine(service.Folder, "Sent", "Sms_" + sid + ".txt")));
        }

        [Fact]
        public void C8_TheMapAndTheDirectionsToTheCustomerComeFromGooglesStandIn()
        {
            // The store stands at 0 Main St; the stand-in puts each house 0.0001 degrees along it.
            service.Client.SQLExecute("INSERT INTO LocationSettingsStrings (SettingKey, SettingValue, Description, LocationSettingsTypeId, HelpID) VALUES ('GoogleMapsStartAddressCoordinates', '43.65,-79.38', '', 1, 0)").Wait();
            Customer("5556665555", "100 Main St");
            var asked = new List<string>();
            var screen = RunWithStandIn(FieldsOf("5556665555") + "tap ROUTE\nwait 2000\nshow\ntap FINISHED\nwait 1000\ntap MAP\nwait 2000\n", asked);
            var route = screen.Substring(screen.IndexOf("> show"));
            Assert.Contains("=== MAP ===", route);
            // 0.01 degrees of longitude at 43.65 degrees north: 0.8 km, 1 minute at 40 km/h.
            Assert.Contains("Head to  100 Main St (0.8 km", route);
            // Each map's marker 1 is where its route starts: the store (ROUTE), the customer's house (MAP).
            var maps = asked.Where(a => a.StartsWith("/maps/api/staticmap")).ToList();
            // Exactly two static map requests must arrive: the first for ROUTE, the second for
            // MAP.
            Assert.Equal(2, maps.Count);
            Assert.Contains("markers=label:1%7C43.65,-79.38", maps[0]);
            // House 100 lies 100 × 0.0001 = 0.01 degrees along Main St, so -79.38 becomes -79.37;
            // %7C is the URL-encoded |.
            Assert.Contains("markers=label:1%7C43.65,-79.37", maps[1]);
        }

        [Fact]
        public void C9_TheCustomerOfAnOpenOrderIsChangedFromItsInfo()
        {
            var bea = service.Client.SaveCustomer(new LormeTia.Customer { FirstName = "Bea", LastName = "Jones", PhoneNumber = "5554445555", TaxExempt = false, CustomerSince = DateTime.Now }).Result;
            service.Client.SaveCustomerDetail(new LormeTia.CustomerDetail { CustomerId = bea.CustomerId, Street = "3 Oak Rd" }).Wait();
            // Starts from order type 4 rather than Delivery, then changes the order's customer
            // from its INFO page by searching Jones and tapping #5; back returns to the summary.
            var screen = Run("tap NEW ORDER\ntap #4\nwait 2000\ntap INFO\nwait 1500\ntap EDIT CUSTOMER\nwait 1500\ntype 1 Jones\nwait 1500\ntap #5\nwait 1500\nback\nwait 1500\n");
            // The summary after back must name Bea and her street; the uppercase name with the
            // formatted phone may appear anywhere in the output.
            var info = screen.Substring(screen.LastIndexOf("=== ORDER SUMMARY ==="));
            Assert.Contains("BEA JONES 555-444-5555", screen);
            Assert.Contains("Bea Jones", info);
            Assert.Contains("3 Oak Rd", info);
        }
    }
}
