using System;
using System.Collections.Generic;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// Order entry on the phone (WELSANEX_IDIOM=Phone) from the program's start, logged in with
    /// PIN 1234, against one data service over a fresh store database.
    /// </summary>
    public class PhoneOrderTests : IClassFixture<RunningDataService>
    {
        readonly RunningDataService service;

        public PhoneOrderTests(RunningDataService service) => this.service = service;

        [Fact]
        public void APhoneUserOpensTheMenuAddsTwoItemsAndSubmits()
        {
            // Dine In at the first table listed; the guest check's phone row is tapped by its glyphs:
            // \uF2E7 the menu, \uF105 submit. The Appetizers button is #2, a menu page's back #1.
            var screen = OrderStartTests.RunAt(new Uri(service.BaseAddress).Port, "tap NEW ORDER\nwait 1000\ntap #2\nwait 2000\ntap #1\nwait 2500\n"
                + "tap \uF2E7\nwait 1500\ntap #2\nwait 1500\ntap Wings\nwait 500\ntap Nachos\nwait 500\ntap #1\nwait 1000\nback\nwait 1000\ntap \uF105\nwait 1000\ntap CONTINUE\nwait 2500\n",
                environment: new Dictionary<string, string> { ["WELSANEX_IDIOM"] = "Phone" });
            var check = screen.Substring(screen.LastIndexOf("> back"));
            Assert.Matches(@"1  Wings +\S*8\.99", check);
            Assert.Matches(@"1  Nachos +\S*7\.49", check);
            Assert.Contains("SUBMIT ORDER ?", check);
            Assert.Contains("=== MainPage ===", screen.Substring(screen.LastIndexOf("> tap CONTINUE")));
            Assert.Equal(2, service.Client.SQLExecute("UPDATE TicketDetails SET ItemName = ItemName WHERE ItemName IN ('Wings', 'Nachos')").Result);
        }
    }
}
