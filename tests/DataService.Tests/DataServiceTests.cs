/*
 * Calls the data service through the app's HTTP client, against a seeded database whose fixture
 * has the inventory run switched off. There is one check per area: heartbeat, login, menus,
 * settings, orders and payment, time clock, stock, templates and customers. Each test either reads
 * seeded rows or writes its own and reads them back, sometimes confirming with raw SQL through the
 * same client.
 */
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using LormeTia;
using Xunit;

namespace DataService.Tests
{
    /// <summary>
    /// The data service with its inventory run off: the run would take the stock check's open
    /// order off stock between the check's reads.
    /// </summary>
    public class DataServiceWithoutInventoryRun : RunningDataService
    {
        /// <summary>
        /// Answering false here is the only difference from the base fixture.
        /// </summary>
        protected override bool InventoryRun => false;
    }

    /// <summary>
    /// One route of each area, called through the app's client (HttpClientAPI) against the seeded database.
    /// </summary>
    public class DataServiceTests : IClassFixture<DataServiceWithoutInventoryRun>
    {
        readonly RunningDataService _service;
        HttpClientAPI.Repository Client => _service.Client;

        public DataServiceTests(DataServiceWithoutInventoryRun service) => _service = service;

        [Fact]
        public async Task HeartbeatAndRawHeartbeatAnswerTrue()
        {
            Assert.True(await Client.HeartBeat());
            using var http = new HttpClient();
            // The raw route answers the text true, which the client turns into the bool checked
            // above.
            Assert.Equal("true", await http.GetStringAsync(_service.BaseAddress + "utilities/heartbeat"));
        }

        [Fact]
        public async Task SeededManagerLogsInWithLoginId()
        {
            // The seeded manager's PIN 1234 serves as the login id and maps to user 1.
            var status = await Client.UserLogin(Enums.LoginMethod.LoginId, 1234);
            Assert.Equal(1, status.UserId);
            Assert.Equal(Enums.UserStatus.Valid, status.UserStatus);
            Assert.Contains(await Client.GetUsers(), u => u.UserId == 1);
        }

        [Fact]
        public async Task OrderTypesMenuAndSeatingChartAreTheSeededOnes()
        {
            Assert.Contains(await Client.OrderTypes(), t => t.OrderType1 == "Dine In");
            Assert.Contains(await Client.MenuCategories(), c => c.MenuCategoryName == "Appetizers");
            Assert.Contains(await Client.GetSeatingCharts(), s => s.ButtonCaption == "Main Room");
        }

        [Fact]
        public async Task SettingsReadTheSeededValues()
        {
            Assert.Equal("Sample Store", await Client.GetString("BusinessName"));
        }

        [Fact]
        public async Task SavedOrderIsSettledByACashPaymentOfItsTotal()
        {
            var order = new Ticket { UserId = 2, TerminalId = 1, OrderTypeId = 1, SeatingChartId = 1, Guests = 1, Subtotal = 10, Tax1 = 0.8, CustomerName = "", Notes = "" };
            var item = new TicketDetail { Qty = 1, ItemName = "Burger", PriceEach = 10, TaxRateId = 1, ItemType = Enums.eItemTypeId.RegularItem, ItemId = 3, GuestId = 1 };
            var orderId = await Client.SaveOrder(new SubmitOrderDTO { Order = order, OrderDetails = new List<TicketDetail> { item }, UserId = 2 });
            Assert.True(orderId > 0);

            var toSettle = await Client.LoadOrderToSettle(orderId, false);
            // A subtotal of 10 plus 0.8 tax gives 10.8, compared to two decimal places.
            Assert.Equal(10.8, toSettle.OrderTotal.GetValueOrDefault(), 2);
            var status = await Client.SaveTransaction((int)Enums.PaymentMethods.Cash, 10.8, 20, 0, 0, toSettle, 1, false, false, 0, 0, 0);
            Assert.True(status.TransactionId > 0);
            Assert.True(status.IsSettled);
        }

        [Fact]
        public async Task NewUserIsNotClockedIn()
        {
            Assert.False(await Client.UserIsClockedIn(2));
        }

        [Fact]
        public async Task StockCheckCountsWhatOpenOrdersWillTake()
        {
            // Item 1 takes one Cola Syrup (12 on hand); an open order of 4 has not taken its share yet.
            await Client.SQLExecute("Insert Into InventoryItemAssignments (InventoryId, ItemId, ItemTypeId, Quantity) Values (@inventory, @item, 1, 1)", new { inventory = 2, item = 1 });
            var order = new Ticket { UserId = 2, TerminalId = 1, OrderTypeId = 1, SeatingChartId = 1, Guests = 1, Subtotal = 20, Tax1 = 0, CustomerName = "", Notes = "" };
            var line = new TicketDetail { Qty = 4, ItemName = "Wings", PriceEach = 5, TaxRateId = 0, ItemType = Enums.eItemTypeId.RegularItem, ItemId = 1, GuestId = 1 };
            await Client.SaveOrder(new SubmitOrderDTO { Order = order, OrderDetails = new List<TicketDetail> { line }, UserId = 2 });

            // Of the 12 Cola Syrup on hand, the open order will take 4, leaving 8; so a request
            // for 9 fails and one for 8 passes.
            var retail = await Client.VerifyRetailInventory(new RegularMenu { RegularItemId = 1 }, 9);
            Assert.False(retail.IsSuccessful);
            Assert.Equal((12.0, 4.0, 9.0), (retail.QuantityOnHand, retail.QuantityAlreadyOnOrder, retail.QuantityRequested));
            Assert.True((await Client.VerifyRetailItemRecipeInventory(1, 8)).IsSuccessful);
            Assert.Contains("Cola Syrup", (await Client.VerifyRetailItemRecipeInventory(1, 9)).NotValidMessage);
        }

        [Fact]
        public async Task ATemplateOfSomeKilobytesIsSaved()
        {
            // 200 rows of about 50 characters each make a template near 10 KB.
            var template = "<table>" + string.Concat(Enumerable.Repeat("<tr><td>Burger &amp; fries</td><td>10.00</td></tr>", 200)) + "</table>";
            Assert.True(await Client.SaveTemplate(template, 0, "Receipt"));
            // Matching on the whole template text finds exactly one row only if the template was
            // saved in full.
            Assert.Equal(1, await Client.SQLExecute("Update HTMLTemplates Set TemplateName = TemplateName Where Template = @template", new { template }));
        }

        [Fact]
        public async Task SavedCustomerReadsBack()
        {
            var saved = await Client.SaveCustomer(new Customer { FirstName = "Ann", LastName = "Buyer", PhoneNumber = "5551234567" });
            Assert.True(saved.CustomerId > 0);
            // Looking the customer up by phone number must give back the id the save returned.
            Assert.Equal(saved.CustomerId, await Client.CustomerIdFromPhoneNumber("5551234567"));
        }
    }
}
