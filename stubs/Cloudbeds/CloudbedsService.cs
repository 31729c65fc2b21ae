// Stands in for the Cloudbeds hotel system's API that the room charge screen calls (the store's
// setting CloudbedsApiUrl points the screen here, CloudbedsApiToken is its bearer token): one
// hotel whose guests are checked in at its front desk (POST /reservations) and whose folios take
// the items that the POS posts to a room (postCustomItem, postAdjustment, postVoidItem). The
// screen reads the checked-in reservations, the hotel's details and its taxes and fees.
// Settings: Cloudbeds:Port (environment WELSANEX_CLOUDBEDS_PORT, default 7767), Cloudbeds:ApiToken
// (WELSANEX_CLOUDBEDS_TOKEN: the token the API takes; any token when unset), Cloudbeds:TaxExclusive
// (the hotel's product tax is added on top of prices; default false). 127.0.0.1 only.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;
using Microsoft.Extensions.Configuration;
using Newtonsoft.Json.Linq;

namespace Cloudbeds
{
    public static class CloudbedsService
    {
        const int PropertyId = 1;

        public static WebApplication Build(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            var fromEnvironment = new Dictionary<string, string>();
            if (Environment.GetEnvironmentVariable("WELSANEX_CLOUDBEDS_PORT") is string port && port != "") fromEnvironment["Cloudbeds:Port"] = port;
            if (Environment.GetEnvironmentVariable("WELSANEX_CLOUDBEDS_TOKEN") is string token && token != "") fromEnvironment["Cloudbeds:ApiToken"] = token;
            builder.Configuration.AddInMemoryCollection(fromEnvironment);
            builder.Configuration.AddCommandLine(args);
            builder.WebHost.UseUrls("http://127.0.0.1:" + builder.Configuration.GetValue("Cloudbeds:Port", 7767));
            var apiToken = builder.Configuration["Cloudbeds:ApiToken"];
            var taxExclusive = builder.Configuration.GetValue("Cloudbeds:TaxExclusive", false);
            var app = builder.Build();
            var reservations = new ConcurrentDictionary<string, Reservation>();
            var nextId = 0;

            // The front desk checks a guest into a room.
            app.MapPost("/reservations", async context =>
            {
                var guest = JObject.Parse(await Body(context));
                var id = System.Threading.Interlocked.Increment(ref nextId);
                var reservation = new Reservation
                {
                    ReservationId = "R" + id.ToString("D6"), GuestId = id, FirstName = (string)guest["firstName"], LastName = (string)guest["lastName"],
                    Room = (string)guest["room"], Status = "checked_in"
                };
                reservations[reservation.ReservationId] = reservation;
                await Reply(context, 200, new JObject { ["reservationID"] = reservation.ReservationId });
            });
            // The front desk reads a guest's folio.
            app.MapGet("/folio", async context =>
            {
                if (!reservations.TryGetValue(context.Request.Query["reservationID"], out var reservation)) { await Reply(context, 404, Failure("reservation not found")); return; }
                await Reply(context, 200, new JObject { ["balance"] = reservation.Balance, ["items"] = new JArray(reservation.Items.Select(i => JObject.FromObject(i))) });
            });

            // This ignores every query parameter, so it returns each reservation in one page
            // whatever the status or dates asked for. Cloudbeds' getReservations filters by status
            // and dates and splits its results into pages.
            app.MapGet("/getReservations", async context =>
            {
                if (!await Authorized(context, apiToken)) return;
                var data = new JArray(reservations.Values.OrderBy(r => r.GuestId).Select(r => new JObject
                {
                    ["propertyID"] = PropertyId, ["reservationID"] = r.ReservationId, ["status"] = r.Status, ["guestID"] = r.GuestId,
                    ["guestName"] = (r.FirstName + " " + r.LastName).Trim(), ["balance"] = r.Balance,
                    ["guestList"] = new JObject
                    {
                        [r.GuestId.ToString()] = new JObject
                        {
                            ["guestName"] = (r.FirstName + " " + r.LastName).Trim(), ["guestFirstName"] = r.FirstName, ["guestLastName"] = r.LastName, ["roomName"] = r.Room
                        }
                    }
                }));
                await Reply(context, 200, new JObject { ["success"] = true, ["data"] = data, ["count"] = data.Count, ["total"] = data.Count });
            });
            // This gives only the property ID. Cloudbeds' getHotelDetails also returns the
            // property's name, address, currency and other details.
            app.MapGet("/getHotelDetails", async context =>
            {
                if (!await Authorized(context, apiToken)) return;
                await Reply(context, 200, new JObject { ["success"] = true, ["data"] = new JObject { ["propertyID"] = PropertyId } });
            });
            // This always answers with one fixed product tax that has no amount or rate, and only
            // its inclusive or exclusive setting follows Cloudbeds:TaxExclusive. Cloudbeds returns
            // each tax and fee set up for the property, with its amount.
            app.MapGet("/getTaxesAndFees", async context =>
            {
                if (!await Authorized(context, apiToken)) return;
                var tax = new JObject
                {
                    ["type"] = "tax", ["name"] = "Sales Tax", ["availableFor"] = new JArray("product"),
                    ["inclusiveOrExclusive"] = taxExclusive ? "exclusive" : "inclusive", ["isDeleted"] = false
                };
                await Reply(context, 200, new JObject { ["success"] = true, ["data"] = new JArray(tax), ["total"] = 1 });
            });
            app.MapPost("/postCustomItem", async context =>
            {
                if (!await Authorized(context, apiToken)) return;
                var form = await context.Request.ReadFormAsync();
                if (!reservations.TryGetValue(form["reservationID"], out var reservation)) { await Reply(context, 200, Failure("reservation not found")); return; }
                var soldProductId = Guid.NewGuid().ToString("N");
                lock (reservation)
                    for (var i = 0; form.ContainsKey($"items[{i}][itemName]"); i++)
                    {
                        var price = double.Parse(form[$"items[{i}][itemPrice]"], CultureInfo.CurrentCulture);
                        var quantity = int.Parse(form[$"items[{i}][itemQuantity]"], CultureInfo.InvariantCulture);
                        reservation.Items.Add(new FolioItem { SoldProductId = soldProductId, AppItemId = form[$"items[{i}][appItemID]"], Name = form[$"items[{i}][itemName]"], Note = form[$"items[{i}][itemNote]"], Quantity = quantity, Price = price });
                    }
                await Reply(context, 200, new JObject { ["success"] = true, ["data"] = new JObject { ["soldProductID"] = soldProductId, ["transactionID"] = Guid.NewGuid().ToString("N") } });
            });
            app.MapPost("/postAdjustment", async context =>
            {
                if (!await Authorized(context, apiToken)) return;
                var form = await context.Request.ReadFormAsync();
                if (!reservations.TryGetValue(form["reservationID"], out var reservation)) { await Reply(context, 200, Failure("reservation not found")); return; }
                var amount = double.Parse(form["amount"], CultureInfo.CurrentCulture);
                var soldProductId = Guid.NewGuid().ToString("N");
                lock (reservation)
                    reservation.Items.Add(new FolioItem { SoldProductId = soldProductId, Name = "Adjustment", Note = form["notes"], Quantity = 1, Price = amount });
                await Reply(context, 200, new JObject { ["success"] = true, ["data"] = new JObject { ["soldProductID"] = soldProductId, ["transactionID"] = Guid.NewGuid().ToString("N") } });
            });
            app.MapPost("/postVoidItem", async context =>
            {
                if (!await Authorized(context, apiToken)) return;
                var form = await context.Request.ReadFormAsync();
                if (!reservations.TryGetValue(form["reservationID"], out var reservation)) { await Reply(context, 200, Failure("reservation not found")); return; }
                int removed;
                lock (reservation)
                    removed = reservation.Items.RemoveAll(x => x.SoldProductId == form["soldProductID"]);
                await Reply(context, 200, removed > 0 ? new JObject { ["success"] = true } : Failure("item not found"));
            });
            return app;
        }

        /// <summary>The request carries the API's bearer token (any token when none is set); else 401.</summary>
        static async Task<bool> Authorized(HttpContext context, string apiToken)
        {
            var header = (string)context.Request.Headers.Authorization ?? "";
            var token = header.StartsWith("Bearer ") ? header.Substring(7).Trim() : "";
            if (token != "" && (string.IsNullOrEmpty(apiToken) || token == apiToken)) return true;
            await Reply(context, 401, Failure("invalid access token"));
            return false;
        }

        static JObject Failure(string message) => new JObject { ["success"] = false, ["message"] = message, ["data"] = new JObject { ["notice"] = message } };

        static async Task<string> Body(HttpContext context)
        {
            using var reader = new StreamReader(context.Request.Body);
            return await reader.ReadToEndAsync();
        }

        static async Task Reply(HttpContext context, int status, JObject body)
        {
            context.Response.StatusCode = status;
            context.Response.ContentType = "application/json";
            await context.Response.WriteAsync(body.ToString(Newtonsoft.Json.Formatting.None));
        }

        class Reservation
        {
            public string ReservationId, FirstName, LastName, Room, Status;
            public long GuestId;
            public List<FolioItem> Items { get; } = new List<FolioItem>();
            public double Balance { get { lock (this) return Items.Sum(i => i.Price * i.Quantity); } }
        }

        public class FolioItem
        {
            public string SoldProductId { get; set; }
            public string AppItemId { get; set; }
            public string Name { get; set; }
            public string Note { get; set; }
            public int Quantity { get; set; }
            public double Price { get; set; }
        }
    }
}
