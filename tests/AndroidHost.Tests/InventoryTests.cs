/*
 * Drives the app's inventory pages through scripted taps and typed entries under PIN 1234, then
 * checks both the printed screens and the quantities the data service stores. Each test passes one
 * script to TimeClockTests.RunAs and slices the returned text at a marker, so an assertion only
 * sees output after a given step. Stored quantities are read through the shared fixture's client.
 * Tests that change Tomatoes read its quantity first, because every test in the class works on the
 * same database.
 */
using System;
using System.Linq;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The inventory jobs from the program's start, logged in as the manager (1234), against one data
    /// service over a fresh store database with the seeded stock: Tomatoes (1, SKU 0123456789012)
    /// and Cola Syrup (2, SKU 0987654321098). Quantities on hand are the received quantities remaining.
    /// </summary>
    public class InventoryTests : IClassFixture<RunningDataService>
    {
        readonly RunningDataService service;
        readonly int port;

        public InventoryTests(RunningDataService service)
        {
            this.service = service;
            // The host is reached only through the port of the fixture's base address.
            port = new Uri(service.BaseAddress).Port;
        }

        /// <summary>
        /// Blocks on the client's task, so each call is a fresh read of the stored quantity.
        /// </summary>
        double OnHand(int inventoryId) => service.Client.GetInventoryItemQuantityRemaining(inventoryId).Result;

        [Fact]
        public void K1_APhysicalCountSetsTheQuantityOnHand()
        {
            var screen = TimeClockTests.RunAs(port, "1234", "tap INVENTORY\nwait 1500\ntap INVENTORY COUNT\nwait 2500\ntap #5\nwait 2000\ntype 1 7\ntap SAVE CHANGES\nwait 2500\n");
            // Slicing at the #5 tap means Cola Syrup only counts if it appears after that tap, not
            // on the item list before it.
            Assert.Contains("Cola Syrup", screen.Substring(screen.IndexOf("> tap #5")));
            Assert.Contains("Inventory count entry saved.", screen);
            // A count sets the quantity rather than adding to it, so the result is exactly the 7
            // typed, whatever the stock was.
            Assert.Equal(7.0, OnHand(2));
        }

        [Fact]
        public void K2_ReceivingADeliveryRaisesTheQuantityOnHand()
        {
            // Read first so the check is relative: for example, 40 before the delivery must become
            // 60 after it.
            var before = OnHand(1);
            // The vendor and unit drop-downs are opened and their rows picked: #2 is the open list's row.
            var screen = TimeClockTests.RunAs(port, "1234", "tap INVENTORY\nwait 1500\ntap RECEIVE INVENTORY\nwait 2500\ntap #6\nwait 2000\ntap Fresh Foods Co\ntap #2\ntap Each\ntap #3\ntype 3 20\ntype 4 2002\ntype 5 12\ntap SAVE\nwait 2500\n");
            Assert.Contains("[2] tap: Fresh Foods Co", screen);
            Assert.Contains("[3] tap: Each", screen);
            Assert.Contains("Inventory received:  20 Each Tomatoes", screen);
            Assert.Equal(before + 20, OnHand(1));
        }

        [Fact]
        public void K3_ShrinkageWithAReasonLowersTheQuantityOnHand()
        {
            var before = OnHand(1);
            var screen = TimeClockTests.RunAs(port, "1234", "tap INVENTORY\nwait 1500\ntap INVENTORY SHRINKAGE\nwait 2500\ntap #6\nwait 2000\ntype 1 5\ntap #2\ntap Spoiled\ntap SAVE CHANGES\nwait 2500\n");
            Assert.Contains("Enter the waste/loss quantity", screen);
            Assert.Equal(before - 5, OnHand(1));
            // The UPDATE returns the rows its WHERE matches, so 1 means exactly one audit row for
            // -5 with this method and the Spoiled note.
            Assert.Equal(1, service.Client.SQLExecute("UPDATE InventoryAuditLog SET IsSynced = 0 WHERE InventoryItemId = 1 AND Quantity = -5 AND Method = 'SaveInventoryShrinkage' AND Notes = 'Spoiled'").Result);
        }

        [Fact]
        public void K4_ATypedBarcodeScanFindsTheItemBySkuAndOpensItsCount()
        {
            var screen = TimeClockTests.RunAs(port, "1234", "tap INVENTORY\nwait 1500\ntap INVENTORY COUNT\nwait 2500\ntap #8\nwait 1500\ntype 1 0987654321098\nwait 2500\n");
            // Two slices, first at the scanner page and then at the typed code, make the editor's
            // checks apply only to output that comes after the scan.
            var scanned = screen.Substring(screen.IndexOf("=== Barcode Scanner ==="));
            var editor = scanned.Substring(scanned.IndexOf("> type 1 0987654321098"));
            Assert.Contains("=== INVENTORY COUNT ===", editor);
            Assert.Contains("Cola Syrup", editor);
            Assert.Contains("SAVE CHANGES", editor);
        }

        [Fact]
        public void K4_AScanOnTheShrinkagePageOpensTheItemsShrinkageEditor()
        {
            var screen = TimeClockTests.RunAs(port, "1234", "tap INVENTORY\nwait 1500\ntap INVENTORY SHRINKAGE\nwait 2500\ntap #7\nwait 1500\ntype 1 0987654321098\nwait 2500\n");
            var editor = screen.Substring(screen.IndexOf("> type 1 0987654321098"));
            Assert.Contains("=== INVENTORY SHRINKAGE ===", editor);
            Assert.Contains("Cola Syrup", editor);
            Assert.Contains("Enter the waste/loss quantity", editor);
        }
    }
}
