/*
 * Runs scripted sessions of the app against a shared data service and a card terminal host. Each
 * test then checks the outcome in three places: the screen text, cut by After to the part
 * following a given command; rows read straight from the store's SQLite file by Query; and the
 * terminal's Answered log together with the slip files the printer writes. The constructor
 * prepares the terminal once per fixture instance under a static lock, so all tests of one fixture
 * share the same terminal and device row. Tests that read the card manager's list archive the
 * earlier card transactions first, because its numbered entries are counted from the newest sale.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DataService.Tests;
using Microsoft.AspNetCore.Builder;
using Microsoft.Data.Sqlite;
using Microsoft.Extensions.DependencyInjection;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The settle and card jobs from the program's start (OrderStartTests.RunAt): the manager (PIN 1234)
    /// opens the settings once (which shows the tablet settle button and the Credit Cards tile), takes
    /// a Take Out order of Wings (9.71 with tax) and settles it, against one data service and one card
    /// terminal stand-in (stubs/CardTerminal, declining above 15.00) at a loopback address of its own,
    /// which the store's DCDirectDevices row and the tablet's card settings name.
    /// </summary>
    public class SettleCardTests : IClassFixture<RunningDataService>
    {
        /// <summary>
        /// xUnit builds a new instance of the class for each test, so this lock and the static
        /// fields below let the terminal setup run once per fixture rather than once per test.
        /// </summary>
        static readonly object starting = new object();
        /// <summary>
        /// The fixture the current terminal and device row belong to; a different fixture means a
        /// fresh store, which needs its own row and terminal.
        /// </summary>
        static RunningDataService started;
        static WebApplication terminalApp;
        /// <summary>
        /// Extra JSON members, hence the leading comma, which Run passes to RunAt as the app's card
        /// settings.
        /// </summary>
        const string CardSettings = ",\"CreditCardInterface\":\"11\",\"DCDirectDevice\":\"1\",\"CreditCardTransactionType\":\"1\",\"DCDirectMerchantId\":\"WELSANEX1\"";
        // The settings page once, then a Take Out order; with no item yet its Appetizers button is #13.
        const string WingsOrder = "tap SETTINGS\nwait 1500\nback\nwait 500\ntap NEW ORDER\ntap #4\nwait 2000\ntap #13\nwait 1000\ntap Wings\nwait 1000\nback\nwait 500\n";
        const string Settle = "tap SETTLE\nwait 1000\ntap SUBMIT AND SETTLE\nwait 1000\n";
        /// <summary>
        /// A whole card sale of one Wings order; the long wait after the swipe leaves time for the
        /// terminal's answer before the next step.
        /// </summary>
        const string CardSale = WingsOrder + Settle + "tap CREDIT\nwait 1500\ntap SWIPE CARD\nwait 8000\n";
        /// <summary>
        /// Backs out of the settle result to the page with the Credit Cards tile and opens the card
        /// manager; each use here follows a swipe.
        /// </summary>
        const string Manager = "back\nwait 500\ntap CREDIT CARDS\nwait 2000\n";

        readonly RunningDataService service;

        public SettleCardTests(RunningDataService service)
        {
            this.service = service;
            lock (starting)
            {
                if (started == service) return;
                terminalApp?.StopAsync().Wait();
                // Random.Next(2, 250) gives a last octet from 2 to 249, so each setup listens on a
                // loopback address of its own.
                var address = "127.0.0." + new Random().Next(2, 250);
                // With a decline limit of 15, one Wings order (9.71) is approved and a doubled one
                // (19.42) is declined, which G4 relies on.
                terminalApp = CardTerminal.CardTerminalHost.Build(new[] { "--CardTerminal:Address=" + address, "--CardTerminal:DeclineAbove=15" });
                terminalApp.StartAsync().Wait();
                Assert.Equal(1, service.Client.SQLExecute("INSERT INTO DCDirectDevices (SerialNumber, Description, IpAddress, SecureDeviceId, DeviceType) VALUES ('T1', 'Counter terminal', '" + address + "', 'CloudEMV2', 0)").Result);
                // Set only after the insert succeeded; if that assertion throws, the next test's
                // constructor stops this terminal and repeats the whole setup.
                started = service;
            }
        }

        /// <summary>
        /// Resolved from the terminal host's services on each use; its Answered list records the
        /// terminal's replies in order.
        /// </summary>
        static CardTerminal.Terminal Terminal => terminalApp.Services.GetRequiredService<CardTerminal.Terminal>();

        /// <summary>
        /// Runs against this fixture's data service port. The environment stays null for the
        /// tablet, and P1 sets the phone idiom through it.
        /// </summary>
        string Run(string script, Dictionary<string, string> environment = null) => OrderStartTests.RunAt(new Uri(service.BaseAddress).Port, script, CardSettings, environment);

        /// <summary>The first column of the first row that the query gives, from the store's database.</summary>
        object Query(string sql)
        {
            using var connection = new SqliteConnection("Data Source=" + Path.Combine(service.Folder, "AmigoPosDB.db"));
            connection.Open();
            using var command = connection.CreateCommand();
            command.CommandText = sql;
            // ExecuteScalar gives null when there is no row. SQLite integers come back as long and
            // reals as double, which is why the tests compare with 1L, 2.5 and 9.71.
            return command.ExecuteScalar();
        }

        /// <summary>
        /// IFNULL makes an empty Tickets table give 0. The highest id is the order the last script
        /// made, and order - 1 is the one before it in the same script.
        /// </summary>
        long LastOrder => (long)Query("SELECT IFNULL(MAX(TicketId), 0) FROM Tickets");

        /// <summary>
        /// Leaves the earlier tests' card transactions out of the card manager's list (as a closed
        /// day does), so that its rows (two entries each, from #10 on, the amount entry after them)
        /// are this run's sales, newest first.
        /// </summary>
        void ArchiveEarlierCardTransactions() => service.Client.SQLExecute("UPDATE CreditCardTransactions SET Archived = 1").Wait();

        /// <summary>The signature slips printed so far, each as the printer stand-in wrote it.</summary>
        string[] Slips() => Directory.GetFiles(Path.Combine(service.Folder, "Printers"), "*Signature-Slip*_*").Select(File.ReadAllText).ToArray();

        /// <summary>
        /// LastIndexOf picks the final echo of the command, so with repeated commands the last one
        /// counts. If the command was never echoed, the -1 makes Substring throw and the test
        /// fails.
        /// </summary>
        static string After(string screen, string command) => screen.Substring(screen.LastIndexOf("> " + command));

        [Fact]
        public void G1_SettleAsksSubmitOrSettleThenOffersThePaymentMethods()
        {
            var screen = Run(WingsOrder + Settle);
            Assert.Contains("=== SETTLE ORDER CONFIRMATION ===", screen);
            Assert.Contains("button: SUBMIT ONLY", screen);
            var methods = After(screen, "tap SUBMIT AND SETTLE");
            Assert.Contains("=== SETTLE ORDER ===", methods);
            Assert.Contains("SELECT THE PAYMENT METHOD", methods);
            foreach (var method in new[] { "CASH BANK", "CREDIT", "MANUAL CREDIT CARD ENTRY" })
                Assert.Contains(" | " + method, methods);
        }

        [Fact]
        public void G2_CashBankPaysTheBalanceAndSettlesTheOrder()
        {
            var screen = Run(WingsOrder + Settle + "tap CASH BANK\nwait 1000\ntap #1\nwait 3000\n");
            Assert.Contains("=== CASH BANK ===", screen);
            Assert.Contains("SETTLE ORDER STATUS: OK", screen);
            var order = LastOrder;
            Assert.Equal(1L, Query("SELECT Settled FROM Tickets WHERE TicketId = " + order));
            Assert.Equal(10L, Query("SELECT TransactionTypeId FROM Transactions WHERE TicketId = " + order));
            // The whole 9.71 total is paid as one transaction; the boxed double must equal 9.71
            // exactly.
            Assert.Equal(9.71, Query("SELECT Amount FROM Transactions WHERE TicketId = " + order));
        }

        [Fact]
        public void G3_AManualCardPaymentIsSavedWithItsTypeAuthCodeAndGratuity()
        {
            // Field 5 gets the auth code and field 6 the tip. Field 7 gets 11.71, the 9.71 balance
            // plus the 2.00 tip.
            var screen = Run(WingsOrder + Settle + "tap MANUAL CREDIT CARD ENTRY\nwait 1000\ntap VISA\ntype 5 4321\ntype 6 2.00\ntype 7 11.71\ntap SETTLE ORDER\nwait 3000\n");
            Assert.Contains("button: MASTERCARD", screen);
            Assert.Contains("SETTLE ORDER STATUS: OK", screen);
            var order = LastOrder;
            Assert.Equal(1L, Query("SELECT Settled FROM Tickets WHERE TicketId = " + order));
            // Concatenating with || turns every column into text, so the tip reads 2.0. The amount
            // stays 9.71, with the tip held apart in GratuityAmount.
            Assert.Equal("18|9.71|2.0|1|4321", Query("SELECT TransactionTypeId || '|' || Amount || '|' || GratuityAmount || '|' || BankCheckNumber || '|' || ExtAuthCode FROM Transactions WHERE TicketId = " + order));
        }

        [Fact]
        public void G4_TheTerminalApprovesASaleThatSettlesTheOrderAndDeclinesOneAboveItsLimit()
        {
            // Two orders run in one session. The first (9.71) is approved and its signature slip
            // printed; the second taps Wings twice, reaching 19.42, above the decline limit.
            var screen = Run(CardSale + "tap SIGNATURE SLIP\nwait 3000\nback\nwait 500\n" + WingsOrder.Replace("tap Wings\n", "tap Wings\nwait 500\ntap Wings\n") + Settle + "tap CREDIT\nwait 1500\ntap SWIPE CARD\nwait 8000\n");
            // IndexOf finds the first swipe, and cutting at the next back keeps only the approved
            // sale's text.
            var approved = screen.Substring(screen.IndexOf("> tap SWIPE CARD"));
            approved = approved.Substring(0, approved.IndexOf("> back"));
            Assert.Contains("APPROVED", approved);
            Assert.Matches(@"EMVSALE \d{6}", approved);
            Assert.Contains("VISA XXXXXXXXXXXX1111", approved);
            Assert.Contains("Tax: | $0.72", screen);
            var declined = After(screen, "tap SWIPE CARD");
            Assert.Contains("DECLINED", declined);
            var order = LastOrder;
            // order - 1 is the approved first order: it is settled, and its payment is type 2 for
            // 9.71 with the card's last four digits.
            Assert.Equal("1|2|9.71|1111", Query("SELECT Settled || '|' || TransactionTypeId || '|' || Amount || '|' || BankCheckNumber FROM Tickets JOIN Transactions ON Transactions.TicketId = Tickets.TicketId WHERE Tickets.TicketId = " + (order - 1)));
            Assert.Equal(1L, Query("SELECT COUNT(*) FROM CreditCardTransactions WHERE TicketId = " + (order - 1)));
            Assert.Equal(0L, Query("SELECT Settled FROM Tickets WHERE TicketId = " + order));
            Assert.Equal("Declined|1", Query("SELECT TxResult || '|' || Void FROM CreditCardTransactions WHERE TicketId = " + order));
            Assert.Contains("EMVPadReset Success RESET", Terminal.Answered);
            // The declined slip carries the doubled order's amount, 2 × 9.71 = 19.42.
            Assert.Contains(Slips(), slip => slip.Contains("DECLINED") && slip.Contains("AMOUNT: 19.42"));
        }

        [Fact]
        public void H1_TheCreditCardsTileOpensTheCardManagerWithItsTransactions()
        {
            // Without this, earlier tests' sales would stay in the list, and the entry numbers
            // used below would point at other rows.
            ArchiveEarlierCardTransactions();
            var screen = After(Run(CardSale + Manager + "show\n"), "show");
            Assert.DoesNotContain("SWIPE CARD", screen);
            foreach (var function in new[] { "ADD GRATUITY", "VOID", "REFUND", "VOICE AUTH", "BATCH SETTLEMENT", "SIGNATURE SLIP", "DOWNLOAD EMV PARAMETERS" })
                Assert.Contains("button: " + function, screen);
            // The newest row must be this run's 9.71 sale with no tip; the pattern allows any
            // spacing after each label.
            Assert.Matches(@"#" + LastOrder + @" \| AUTH CODE +\d{6} \| TRANS ID +\d+ \| STATION +\d+ \| SALE +\S*9\.71 \| VISA XXXXX 1111 \| NO TIP", screen);
        }

        [Fact]
        public void H2_ATipIsAddedToTheSaleOnTheTerminalAndOnTheOrdersPayment()
        {
            ArchiveEarlierCardTransactions();
            // With one sale listed, #10 and #11 are its entries and #12 is the amount field that
            // follows them.
            var screen = After(Run(CardSale + Manager + "tap ADD GRATUITY\nwait 1000\ntap #11\nwait 1500\ntype 12 2.50\ntap PROCESS ADD GRATUITY\nwait 3000\n"), "tap PROCESS ADD GRATUITY");
            Assert.Contains("APPROVED", screen);
            Assert.Matches(@"ADJUSTBYRECORDNO \d{6}", screen);
            Assert.Contains("12.21", screen);
            Assert.Equal(2.5, Query("SELECT GratuityAmount FROM Transactions WHERE Void = 0 AND TicketId = " + LastOrder));
        }

        [Fact]
        public void H3_TheNewestSaleIsVoidedAndAnEarlierOneRefunded()
        {
            ArchiveEarlierCardTransactions();
            // With two sales listed, #10 and #11 belong to the newest and #12 and #13 to the
            // earlier one. So #11 voids the newest, #13 refunds the earlier, and #14 takes the
            // 5.00.
            var screen = Run(CardSale + "back\nwait 500\n" + CardSale + Manager + "tap VOID\nwait 1000\ntap #11\nwait 1500\ntap PROCESS VOID\nwait 3000\n"
                + "tap REFUND\nwait 1000\ntap #13\nwait 1500\ntype 14 5.00\ntap PROCESS REFUND\nwait 3000\n");
            var voided = After(screen, "tap PROCESS VOID");
            Assert.Matches(@"VOIDSALEBYRECORDNO \d{6}", voided.Substring(0, voided.IndexOf("> tap REFUND")));
            var refunded = After(screen, "tap PROCESS REFUND");
            Assert.Matches(@"EMVRETURN \d{6}", refunded);
            Assert.Contains("5.00", refunded);
            var order = LastOrder;
            Assert.Equal("0|1", Query("SELECT Settled || '|' || Transactions.Void FROM Tickets JOIN Transactions ON Transactions.TicketId = Tickets.TicketId WHERE Tickets.TicketId = " + order));
            // ORDER BY TransactionId DESC with ExecuteScalar reads the earlier order's newest card
            // row, the refund: not void, type 2, 5.0.
            Assert.Equal("0|2|5.0", Query("SELECT Void || '|' || TransactionTypeId || '|' || TxAmount FROM CreditCardTransactions WHERE TicketId = " + (order - 1) + " ORDER BY TransactionId DESC"));
        }

        [Fact]
        public void H4_TheCardManagerListsTheSalesAndOpensOneByItsTransactionId()
        {
            ArchiveEarlierCardTransactions();
            // The next id after the highest card transaction, which the first sale of this run is
            // expected to receive.
            var first = (long)Query("SELECT IFNULL(MAX(TransactionId), 0) FROM CreditCardTransactions") + 1;
            var order = LastOrder + 1;
            // Field 8 takes the transaction id to search for. Then the signature slip of entry
            // #11, the newest sale, is printed.
            var screen = Run(CardSale + "back\nwait 500\n" + CardSale + Manager + "show\ntype 8 " + first + "\ntap SEARCH\nwait 1500\n"
                + "tap SIGNATURE SLIP\nwait 1500\ntap #11\nwait 1500\ntap PRINT SIGNATURE SLIP\nwait 3000\n");
            var list = After(screen, "show");
            Assert.True(list.IndexOf("#" + (order + 1) + " | AUTH CODE") < list.IndexOf("#" + order + " | AUTH CODE"), "newest first");
            var opened = After(screen, "tap SEARCH");
            Assert.Matches(@"TransactionId\s+" + first + @"\s", opened);
            Assert.Matches(@"ORDER ID\s+" + order + @"\s", opened);
            Assert.Contains("ENTER THE GRATUITY AMOUNT", opened);
            var newest = "AUTH CODE: " + Query("SELECT TxAuthNo FROM CreditCardTransactions WHERE TicketId = " + (order + 1));
            Assert.Contains(Slips(), slip => slip.Contains(newest) && slip.Contains("APPROVED") && slip.Contains("MERCHANT COPY"));
        }

        [Fact]
        public void H5_VoiceAuthAndTheBatchSettlementRunOnTheTerminal()
        {
            // No order is taken here. NEW ORDER and back only pass through to the page with the
            // Credit Cards tile before voice auth, batch settlement and parameter download.
            var screen = Run("tap SETTINGS\nwait 1500\nback\nwait 500\ntap NEW ORDER\nback\nwait 500\ntap CREDIT CARDS\nwait 2000\n"
                + "tap VOICE AUTH\nwait 2000\ntap BATCH SETTLEMENT\nwait 2000\ntap SETTLE BATCH\nwait 2000\ntap DOWNLOAD EMV PARAMETERS\nwait 1000\ntap DOWNLOAD\nwait 2000\n");
            Assert.Contains("EMVVoiceAuth Success VOICE AUTH ACCEPTED", Terminal.Answered);
            Assert.Contains("BatchSummary Success BATCH SUMMARY", Terminal.Answered);
            Assert.Contains("BatchClose Success BATCH CLOSED", Terminal.Answered);
            Assert.Contains("EMVParamDownload Success PARAMETERS DOWNLOADED", Terminal.Answered);
            var closed = After(screen, "tap SETTLE BATCH");
            // Cut before the parameter download, so SUCCESS and BATCH NO must come from the batch
            // close.
            closed = closed.Substring(0, closed.IndexOf("> tap DOWNLOAD EMV"));
            Assert.Contains("SUCCESS", closed);
            Assert.Contains("BATCH NO", closed);
        }

        [Fact]
        public void P1_OnThePhoneACardSaleShowsItsTotalAndIsApprovedAndTheCardManagerAdjustsATip()
        {
            ArchiveEarlierCardTransactions();
            // Answered still holds earlier tests' replies, so only entries past this count belong
            // to this test.
            var before = Terminal.Answered.Count;
            // The phone's Take Out order (its name prompt cancelled) takes Wings from the guest check's
            // menu button (\uF2E7) and is settled from its settle button (\uF788).
            var screen = Run("tap NEW ORDER\nwait 1000\ntap #4\nwait 2000\ntap Cancel\ntap \uF2E7\nwait 1500\ntap #2\nwait 1500\ntap Wings\nwait 500\ntap #1\nwait 1000\nback\nwait 1000\n"
                + Settle.Replace("tap SETTLE", "tap \uF788") + "tap CREDIT\nwait 1500\ntap SWIPE CARD\nwait 2000\n" + Manager + "tap SETTINGS\nwait 2000\n"
                + "tap ADD GRATUITY\nwait 1000\ntap #1\nwait 1500\ntap PROCESS ADD GRATUITY\nwait 1000\ntype 3 2.50\ntap PROCESS ADD GRATUITY\nwait 3000\n",
                new Dictionary<string, string> { ["WELSANEX_IDIOM"] = "Phone" });
            var order = LastOrder;
            Assert.Matches(@"TOTAL\s+\S*9\.71", screen.Substring(screen.IndexOf("=== SETTLE CREDIT ===")));
            var sale = After(screen, "tap SWIPE CARD");
            Assert.Matches(@"STATUS\s+APPROVED", sale.Substring(0, sale.IndexOf("> back")));
            Assert.Equal("1|Approved", Query("SELECT Settled || '|' || TxResult FROM Tickets JOIN CreditCardTransactions ON CreditCardTransactions.TicketId = Tickets.TicketId WHERE TransactionTypeId = 1 AND Tickets.TicketId = " + order));
            Assert.Matches(@"#" + order + @" \| TRANS ID +\d+ \| STATION +\d+ \| SALE +\S*9\.71", After(screen, "tap SETTINGS"));
            // The first PROCESS ADD GRATUITY, with no amount typed yet, is refused; field 3 then
            // gets 2.50.
            Assert.Contains("[snackbar] Enter a gratuity amount greater than zero", screen);
            // Leaving out pad resets, the terminal must have answered exactly the sale and then
            // the tip adjustment, in that order.
            Assert.Equal(new[] { "EMVSale Approved APPROVED", "AdjustByRecordNo Approved APPROVED" }, Terminal.Answered.Skip(before).Where(answer => !answer.StartsWith("EMVPadReset")));
            Assert.Equal(2.5, Query("SELECT GratuityAmount FROM Transactions WHERE Void = 0 AND TicketId = " + order));
        }
    }
}
