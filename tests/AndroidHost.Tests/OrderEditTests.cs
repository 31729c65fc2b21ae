/*
 * Edits take-out and dine-in orders through the host's order entry buttons, then checks both the
 * printed check and the rows the data service saved. Every script begins with a New Order tap,
 * because OrderStartTests.RunAt returns the host's text starting at that tap. Count runs an UPDATE
 * that sets a column to itself, so its row count verifies saved values without changing them. All
 * tests in the class share one fixture and therefore one database.
 */
using System;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The order editing jobs from the program's start: a take-out order (wings added from the Appetizers
    /// category) edited through the order entry buttons, with what the data service saves.
    /// </summary>
    public class OrderEditTests : IClassFixture<RunningDataService>
    {
        /// <summary>
        /// New Order, button #4, category #13, Wings, then back to the check; the later taps in
        /// each script depend on this page state.
        /// </summary>
        const string TakeOutWithWings = "tap NEW ORDER\ntap #4\nwait 2000\ntap #13\nwait 800\ntap Wings\nwait 500\nback\n";
        /// <summary>
        /// Submitting is what writes the ticket, so the tests that check saved rows end with this.
        /// </summary>
        const string SubmitIt = "tap SUBMIT\ntap CONTINUE\nwait 2500\n";
        readonly RunningDataService service;

        public OrderEditTests(RunningDataService service) => this.service = service;

        string Run(string script) => OrderStartTests.RunAt(new Uri(service.BaseAddress).Port, script);

        /// <summary>Rows that the statement's WHERE finds (an UPDATE that changes nothing).</summary>
        int Count(string table, string set, string where) =>
            service.Client.SQLExecute($"UPDATE {table} SET {set} = {set} WHERE {where}").Result;

        [Fact]
        public void D10_HoldAllHoldsTheItemsAndTheSubmitSavesThemHeld()
        {
            var screen = Run(TakeOutWithWings + "tap #6\ntap HOLD ALL\nwait 800\n" + SubmitIt);
            Assert.Contains("[snackbar] HOLD ALL OK", screen);
            // Exactly one Wings detail row must carry status 2 after the submit.
            Assert.Equal(1, Count("TicketDetails", "ItemStatusID", "ItemName = 'Wings' AND ItemStatusID = 2"));
        }

        [Fact]
        public void D11_PlusAddsAGuestAndNextGuestTakesTheNewItems()
        {
            var screen = Run("tap NEW ORDER\ntap #4\nwait 2000\ntap #8\nshow\ntap #9\nshow\n");
            Assert.Contains("GUEST 1 OF 2", screen);
            // The last show follows the #9 tap, so only that output must read guest 2 of 2.
            Assert.Contains("GUEST 2 OF 2", screen.Substring(screen.LastIndexOf("> show")));
        }

        [Fact]
        public void D12_OrderInfoSetsTheNameTheTypeAndTheTableAndTheOrderTakesANote()
        {
            var screen = Run("tap NEW ORDER\ntap #4\nwait 2000\ntap INFO\nwait 500\ntype 8 SMITH\ntap #9\ntap #4\nwait 1500\ntap #3\nwait 1000\nshow\nback\ntap ADD NOTE\nwait 500\n");
            var info = screen.Substring(screen.LastIndexOf("=== ORDER SUMMARY ==="));
            // Carriage returns are removed so that a label and its value on the next line match
            // whether lines end in CRLF or LF.
            Assert.Contains("ORDER TYPE\n          Dine In", info.Replace("\r", ""));
            Assert.Contains("TABLE\n          4", info.Replace("\r", ""));
            Assert.Contains("entry: SMITH", info);
            var entry = screen.Substring(screen.LastIndexOf("=== OrderEntryPage ==="));
            Assert.Contains("TABLE 4", entry);
            Assert.Contains("prompt: ORDER NOTES", entry);
        }

        [Fact]
        public void D13_AOneTimeDiscountComesOffTheTotalAndRemovingItPutsItBack()
        {
            var screen = Run(TakeOutWithWings + "tap DISCOUNT\nwait 500\ntap FIXED AMOUNT\ntype 3 2.00\ntap #4\nwait 500\nback\nshow\ntap DISCOUNT\nwait 500\ntap #6\nback\nshow\n");
            var discounted = screen.Substring(screen.IndexOf("> show"));
            // Wings at 8.99 plus 8% tax is 9.7092, shown as 9.71; the discounted total of 7.71 is
            // that amount less 2.00.
            Assert.Contains("¤7.71", discounted);
            Assert.Contains("DISCOUNT ¤2.00", discounted);
            // The last show follows the removal (#6), so its total is back at 9.71 with no
            // discount line.
            var removed = screen.Substring(screen.LastIndexOf("> show"));
            Assert.Contains("¤9.71", removed);
            Assert.DoesNotContain("DISCOUNT ¤", removed);
        }

        [Fact]
        public void D14_ATypedGratuityAndAFixedRateButtonGoIntoTheTotalAndTheTypedOneIsSaved()
        {
            // The page: the fixed-rate buttons #1 and #3 (no rate is set: 0), the pad's keys #5-#16 and its enter key #17.
            const string Gratuity = "tap GRATUITY\nwait 800\n";
            var screen = Run(TakeOutWithWings + Gratuity + "tap 5\ntap #15\ntap #15\ntap #17\nback\nshow\n" + Gratuity + "tap #1\nback\nshow\n" + Gratuity + "tap #17\nback\n" + SubmitIt);
            var typed = screen.Substring(screen.IndexOf("> show"));
            Assert.Contains("GRATUITY ¤5.00", typed);
            Assert.Contains("¤14.71", typed);
            // The slice runs from the last show to the third gratuity visit, so it holds only the
            // check after fixed-rate button #1, whose rate of 0 leaves the total at 9.71.
            var fixedRate = screen.Substring(screen.LastIndexOf("> show"), screen.LastIndexOf("> tap GRATUITY") - screen.LastIndexOf("> show"));
            Assert.Contains("¤9.71", fixedRate);
            Assert.DoesNotContain("GRATUITY ¤", fixedRate);
            // The third visit only presses enter, and the submitted ticket must still hold the
            // typed 5.
            Assert.Equal(1, Count("Tickets", "GratuityAmount", "GratuityAmount = 5 AND GratuityTypeID = 5"));
        }

        [Fact]
        public void D14_AnOrderTypesSurchargeAndMandatoryGratuityGoIntoTheTotalAndAreSaved()
        {
            // Dine In: a 2.00 surcharge taxed at rate 1 (8%), and 10% gratuity from two guests on.
            Assert.Equal(1, service.Client.SQLExecute("UPDATE OrderTypes SET SurchargeType = 1, SurchargeAmount = 2, SurchargeTaxRateId = 1, MandatoryGratuity = 1, MinimumGuestsForGratuity = 2, GratuityAmount = 0.1 WHERE OrderTypeId = 1").Result);
            // Table 5; + (#8) makes two guests, and Appetizers is then #14.
            var screen = Run("tap NEW ORDER\ntap #2\nwait 1000\ntap #2\nwait 1500\ntap #8\ntap #14\nwait 800\ntap Wings\nwait 500\nback\nshow\n" + SubmitIt);
            var check = screen.Substring(screen.LastIndexOf("> show"));
            // Traced: Wings 8.99 and surcharge 2.00; gratuity is 10% of 8.99 = 0.899, shown as
            // 0.90; tax is 8% of 10.99 = 0.8792, shown as 0.88; the total is 12.77.
            Assert.Contains("SURCHARGE ¤2.00", check);
            Assert.Contains("GRATUITY ¤0.90", check);
            Assert.Contains("TAX ¤0.88", check);
            Assert.Contains("¤12.77", check);
            // The BETWEEN ranges accept the stored gratuity and tax whether they were kept
            // unrounded (0.899, 0.8792) or rounded.
            Assert.Equal(1, Count("Tickets", "SurchargeAmount", "SurchargeAmount = 2 AND Guests = 2 AND GratuityAmount BETWEEN 0.89 AND 0.9 AND Tax1 BETWEEN 0.87 AND 0.88"));
        }

        [Fact]
        public void D15_ANewLoyaltyCardIsSavedAndTheOrderCarriesIt()
        {
            var screen = Run(TakeOutWithWings + "tap #6\ntap LOYALTY\nwait 500\ntype 2 12345\ntap #3\nwait 800\nshow\ntap SAVE\nwait 800\nback\nshow\nback\n" + SubmitIt);
            Assert.Contains("CLICK SAVE IF THIS IS A NEW LOYALTY CARD", screen);
            // The loyalty button shows the card's bonus once a card is on the order.
            Assert.Contains("| ¤0.00", screen.Substring(screen.LastIndexOf("> show")));
            // The typed stripe 12345 must be saved once as a card of type 2, and the submitted
            // ticket must reference card id 1.
            Assert.Equal(1, Count("GiftCards", "Disable", "GiftCardStripe = '12345' AND GiftCardTypeID = 2"));
            Assert.Equal(1, Count("Tickets", "Settled", "LoyaltyCardId = 1"));
        }

        [Fact]
        public void D16_CompOrderSavesTheOrderSettledAndComped()
        {
            var screen = Run(TakeOutWithWings + "tap #6\ntap COMP ORDER\nwait 500\ntap CONTINUE\nwait 2500\n");
            // After comping, CONTINUE must land back on the main page.
            Assert.Contains("=== MainPage ===", screen.Substring(screen.LastIndexOf("> tap CONTINUE")));
            Assert.Equal(1, Count("TicketDetails", "ItemStatusID", "ItemName = 'Wings' AND ItemStatusID = 4 AND CompUserId = 1"));
            // Exactly one ticket must be settled with a zero subtotal.
            Assert.Equal(1, Count("Tickets", "Settled", "Settled = 1 AND Subtotal = 0"));
        }

        [Fact]
        public void D18_TransferServerMovesTheSavedOrderToTheChosenServer()
        {
            // A saved order is moved: a dine-in order is sent, then recalled from its table.
            const string Table = "tap NEW ORDER\ntap #2\nwait 1000\ntap #1\nwait 1500\n";
            var screen = Run(Table + "tap #13\nwait 800\ntap Wings\nwait 500\nback\n" + SubmitIt +
                Table + "tap RECALL\nwait 2500\ntap #6\ntap TRANSFER SERVER\nwait 800\ntap #4\nback\nback\nshow\n");
            // The first server that the list offers takes the order.
            Assert.Contains("TRANSFER SERVER: ", screen.Substring(screen.LastIndexOf("> show")));
            // Exactly one dine-in ticket must now belong to a user other than 1.
            Assert.Equal(1, Count("Tickets", "UserId", "OrderTypeId = 1 AND UserId <> 1"));
        }
    }
}
