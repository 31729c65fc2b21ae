using System;
using System.Linq;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// Jobs C2-C9 from the program's start (OrderStartTests.RunAt): the customer screen of a
    /// delivery order (New Order, item 6) against one data service over a fresh store database.
    /// C4 and C6-C8 have no tablet view: tests/NormeVia.Tests/CustomerInfoViewModelTests.vb and
    /// SmsEditorViewModelTests.vb drive them through their view models.
    /// </summary>
    public class CustomerTests : IClassFixture<RunningDataService>
    {
        const string Delivery = "tap NEW ORDER\ntap #6\nwait 1500\n";
        readonly RunningDataService service;
        readonly int port;

        public CustomerTests(RunningDataService service)
        {
            this.service = service;
            port = new Uri(service.BaseAddress).Port;
        }

        string Run(string script) => OrderStartTests.RunAt(port, script);

        [Fact]
        public void C2_TheRecentCallsListTheCallerIdLogAndACallerOpensTheirCustomer()
        {
            Assert.Equal(1, service.Client.SQLExecute("INSERT INTO CallerIdEntries (LogId, CallerIDLine, CallerIdPhone, CallerIdName, TimeDateStamp) VALUES (7, '1', '5559876543', 'JOHN CALLER', GETDATE())").Result);
            var screen = Run(Delivery + "show\ntap #5\nwait 2500\n");
            Assert.Contains("item: JOHN CALLER | 555-987-6543", screen);
            Assert.Contains("[5] button: JOHN CALLER", screen);
            Assert.Contains("entry: 5559876543", screen.Substring(screen.IndexOf("=== CustomerInfoFieldsPage ===")));
        }

        [Fact]
        public void C3_ANewCustomerIsSavedWithNameAndAddressAndTheAddressCanBeEdited()
        {
            var added = Run(Delivery + "type 1 5552223333\ntap #2\nwait 2000\ntype 2 Ann\ntype 3 Smith\ntype 6 12 Main St\ntap CONTINUE\nwait 2000\n");
            Assert.Contains("Ann Smith 555-222-3333", added.Substring(added.IndexOf("=== OrderEntryPage ===")));
            var edited = Run(Delivery + "type 1 5552223333\nwait 1500\nshow\ntap #4\nwait 2000\ntype 6 14 Elm St\ntap CONTINUE\nwait 2000\n");
            Assert.Contains("item: Ann Smith | 5552223333 | 12 Main St", edited);
            var saved = service.Client.GetCustomersListSearchResultsByNameAndPhone("5552223333").Result.Single();
            Assert.Equal("14 Elm St", saved.Street);
        }

        [Fact]
        public void C5_BlockAsksTheReasonAndBlocksTheCustomer()
        {
            // The fields page has 16 targets (BLOCK last); the reason prompt is the 17th.
            var screen = Run(Delivery + "type 1 5556667777\ntap #2\nwait 2000\ntap BLOCK\nwait 1000\nshow\ntype 17 Bad checks\ntap OK\nwait 2000\n");
            Assert.Contains("ENTER THE REASON TO BLOCK THE CUSTOMER", screen);
            var detailsId = service.Client.GetCustomersListSearchResultsByNameAndPhone("5556667777").Result.Single().CustomerDetailsId;
            var customer = service.Client.GetCustomer(detailsId, false, false, "", "", "", 0).Result;
            Assert.True(customer.IsBlocked);
            Assert.Equal("Bad checks", customer.ReasonBlocked);
        }

        [Fact]
        public void C9_TheCustomerOfAnOpenOrderIsChangedFromItsInfo()
        {
            var bea = service.Client.SaveCustomer(new LormeTia.Customer { FirstName = "Bea", LastName = "Jones", PhoneNumber = "5554445555", TaxExempt = false, CustomerSince = DateTime.Now }).Result;
            service.Client.SaveCustomerDetail(new LormeTia.CustomerDetail { CustomerId = bea.CustomerId, Street = "3 Oak Rd" }).Wait();
            var screen = Run("tap NEW ORDER\ntap #4\nwait 2000\ntap INFO\nwait 1500\ntap EDIT CUSTOMER\nwait 1500\ntype 1 Jones\nwait 1500\ntap #5\nwait 1500\nback\nwait 1500\n");
            var info = screen.Substring(screen.LastIndexOf("=== ORDER SUMMARY ==="));
            Assert.Contains("BEA JONES 555-444-5555", screen);
            Assert.Contains("Bea Jones", info);
            Assert.Contains("3 Oak Rd", info);
        }
    }
}
