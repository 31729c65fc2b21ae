using System;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The order entry jobs from the program's start: a take-out order is opened (logged in with PIN 1234)
    /// and its guest check is filled from the seeded menu, against one data service over a fresh
    /// store database. Tax rate 1 charges 8%.
    /// </summary>
    public class OrderEntryTests : IClassFixture<RunningDataService>
    {
        // New Order, Take Out; on the order entry page the category buttons are then #13
        // Appetizers, #15 Beer and #17 Entrees, and a menu page's back button is #1.
        const string TakeOut = "tap NEW ORDER\ntap #4\nwait 2500\n";
        readonly RunningDataService service;
        readonly int port;

        public OrderEntryTests(RunningDataService service)
        {
            this.service = service;
            port = new Uri(service.BaseAddress).Port;
        }

        string Run(string script) => OrderStartTests.RunAt(port, TakeOut + script);

        static string Last(string screen, string page) => screen.Substring(screen.LastIndexOf(page));

        [Fact]
        public void D1_ACategoryListsItsItemsAndTheyGoOntoTheCheckWithTotalAndTax()
        {
            var screen = Run("tap #13\nwait 1500\ntap Wings\nwait 500\ntap Nachos\nwait 500\ntap #1\nwait 1000\nshow\n");
            var menu = Last(screen, "=== Appetizers ===");
            Assert.Contains("button: Nachos", menu);
            Assert.DoesNotContain("button: Burger", menu);
            var check = Last(screen, "=== OrderEntryPage ===");
            Assert.Matches(@"1  Wings +\S*8\.99", check);
            Assert.Matches(@"1  Nachos +\S*7\.49", check);
            Assert.Contains("TAX ", check);
            Assert.Contains("1.32", check);
            Assert.Contains("17.80", check);
        }

        [Fact]
        public void D2_AMandatoryModifierIsAskedForAndTheChosenOnesShowUnderTheirItem()
        {
            var screen = Run("tap #17\nwait 1500\ntap Burger\nwait 1500\ntap #1\nwait 500\ntap Medium\nwait 300\ntap Toppings\nwait 300\ntap Bacon\nwait 300\ntap #1\nwait 800\ntap #1\nwait 1000\nshow\n");
            Assert.Contains("MANDATORY MODIFIER NOT SELECTED", screen);
            var check = Last(screen, "=== OrderEntryPage ===");
            Assert.Matches(@"1  Burger +\S*11\.99\s+Medium\s+Bacon +\S*1\.50", check);
            Assert.Contains("14.57", check);
        }

        [Fact]
        public void D3_ADrinkOpensItsBarModifiersAndPrepAndTheyGoOntoIt()
        {
            var screen = Run("tap #15\nwait 1500\ntap Draft Beer\nwait 1500\ntap Stirred\nwait 300\ntap Double\nwait 500\nback\nwait 500\nback\nwait 1000\nshow\n");
            Assert.Contains("button: Rocks", Last(screen, "=== Draft Beer ==="));
            var check = Last(screen, "=== OrderEntryPage ===");
            Assert.Matches(@"1  Draft Beer +\S*5\.00\s+Stirred Double +\S*3\.00", check);
            Assert.Contains("8.64", check);
        }

        [Fact]
        public void D5_AMiscItemTakesItsTypedNameAndPrice()
        {
            var screen = Run("tap MISC\nwait 1500\ntype 1 Gift Wrap\ntype 2 3.50\ntap #4\ntap ADD TO ORDER\nwait 1500\nshow\n");
            var check = Last(screen, "=== OrderEntryPage ===");
            Assert.Matches(@"1  Gift Wrap +\S*3\.50", check);
            Assert.Contains("3.78", check);
        }

        [Fact]
        public void D7_AnItemSoldByWeightIsPricedAtTheTypedWeight()
        {
            var screen = Run("tap #17\nwait 1500\ntap Shrimp\nwait 1000\ntype 1 1.5\ntap Add To Order\nwait 1000\ntap #1\nwait 1000\nshow\n");
            Assert.Contains("=== BULK ITEM WEIGHT ENTRY ===", screen);
            var check = Last(screen, "=== OrderEntryPage ===");
            Assert.Matches(@"1  1\.5 ?Shrimp.*18\.00", check);
            Assert.Contains("19.44", check);
        }

        [Fact]
        public void D8_ALinesQuantityAndPriceChangeAndItTakesANote()
        {
            // The take-out name prompt is answered first, so the note prompt is #5 on the menu page.
            var screen = Run("tap OK\nwait 500\ntap #13\nwait 1500\ntap Wings\nwait 800\ntap #1\nwait 1000\ntap #11\nwait 1000\ntap +\nwait 300\ntype 8 10.00\ntap PRICECHANGE\nwait 800\ntap #11\nwait 1000\ntap ITEM NOTES\nwait 800\ntype 5 NO CELERY\ntap OK\nwait 800\nback\nwait 500\nback\nwait 1000\nshow\n");
            var check = Last(screen, "=== OrderEntryPage ===");
            Assert.Matches(@"2  Wings +\S*20\.00\s+NO CELERY", check);
            Assert.Contains("21.60", check);
        }

        [Fact]
        public void D9_ASavedLineIsRemovedWithAReasonAndItsStockIsGivenBack()
        {
            // Wings uses 2 Tomatoes (stock 40): the data service's inventory run takes them once
            // the order is saved, and YES to the return to inventory question gives them back.
            Assert.Equal(1, service.Client.SQLExecute("INSERT INTO InventoryItemAssignments (InventoryId, ItemId, ItemTypeId, Quantity) VALUES (1, 1, 1, 2)").Result);
            // A dine-in order on table 6 is saved and recalled, so its lines ask for a reason.
            var screen = OrderStartTests.RunAt(port, "tap NEW ORDER\ntap #2\nwait 2000\ntap #1\nwait 2500\ntap #13\nwait 1500\ntap Wings\nwait 500\ntap Nachos\nwait 500\ntap #1\nwait 1000\n" +
                "tap SUBMIT\nwait 500\ntap CONTINUE\nwait 3000\ntap NEW ORDER\ntap #2\nwait 2000\ntap #1\nwait 1500\ntap RECALL\nwait 2500\n" +
                "tap Wings\nwait 1000\ntap REMOVEITEM\nwait 1000\ntap ENTERED IN ERROR\nwait 1500\nshow\ntap YES\nwait 1500\nshow\n");
            Assert.Contains("button: CUSTOMER CHANGED MIND", Last(screen, "=== SELECT THE REASON ==="));
            Assert.Contains("RETURN TO INVENTORY MESSAGE", Last(screen, "=== ReturnToInventoryView ==="));
            var check = Last(screen, "=== OrderEntryPage ===");
            Assert.Contains("Dine In ORDER 1", check);
            // Wings is out of the totals: Nachos 7.49 and its tax.
            Assert.Matches(@"TAX \S*0\.60", check);
            Assert.Contains("8.09", check);
            Assert.Equal(1, service.Client.SQLExecute("UPDATE InventoryUsage SET Archived = 0 WHERE InventoryItemId = 1 AND TicketDetailsId IN (SELECT TicketDetailsId FROM TicketDetails WHERE ItemName = 'Wings')").Result);
            Assert.Equal(40, service.Client.GetInventoryItemQuantityRemaining(1).Result);
        }
    }
}
