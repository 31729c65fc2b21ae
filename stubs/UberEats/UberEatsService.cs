// Stands in for the Uber Eats order service that the store's data service calls (its ubereats/*
// routes): the store's orders from the Uber Eats app, held in memory. A customer's order comes in
// by POST /orders (the order as the order details show it); the store lists its orders, reads
// one, accepts it with a ready time, marks it ready, cancels or denies it, moves its ready time,
// adjusts its price and takes its items out of stock (fulfilment issues that ask the customer);
// an access token is handed out for the store's client id and secret.
// Setting: UberEats:Port (environment WELSANEX_UBEREATS_PORT, default 7766), 127.0.0.1 only.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;
using Microsoft.Extensions.Configuration;
using Newtonsoft.Json.Linq;

namespace UberEats
{
    public static class UberEatsService
    {
        public static WebApplication Build(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            if (Environment.GetEnvironmentVariable("WELSANEX_UBEREATS_PORT") is string port && port != "")
                builder.Configuration.AddInMemoryCollection(new Dictionary<string, string> { ["UberEats:Port"] = port });
            builder.Configuration.AddCommandLine(args);
            builder.WebHost.UseUrls("http://127.0.0.1:" + builder.Configuration.GetValue("UberEats:Port", 7766));
            var app = builder.Build();
            var orders = new ConcurrentDictionary<string, JObject>();
            var tokens = new ConcurrentDictionary<string, string>();

            app.MapPost("/orders", async context =>
            {
                var order = JObject.Parse(await Body(context));
                var id = Guid.NewGuid().ToString();
                order["id"] = id;
                order["display_id"] = id.Substring(0, 5).ToUpperInvariant();
                order["state"] = "OFFERED";
                order["status"] ??= "ACTIVE";
                order["created_time"] = DateTime.Now;
                // Each customer's earlier orders at the store.
                foreach (var customer in order["customers"] ?? new JArray())
                    customer["order_history"] = new JObject
                    {
                        ["past_order_count"] = orders.Values.Count(o => (o["customers"] ?? new JArray()).Any(c => (string)c["name"]?["display_name"] == (string)customer["name"]?["display_name"]))
                    };
                lock (orders) orders[id] = order;
                await Reply(context, 200, new JObject { ["id"] = id });
            });
            app.MapGet("/orders", async context =>
            {
                var states = Words(context.Request.Query["state"]);
                var statuses = Words(context.Request.Query["status"]);
                JArray data;
                // Orders change under other requests: each is copied as it stands.
                lock (orders)
                    data = new JArray(orders.Values
                        .Where(o => states.Count == 0 || states.Contains((string)o["state"]))
                        .Where(o => statuses.Count == 0 || statuses.Contains((string)o["status"]))
                        .OrderBy(o => (DateTime)o["created_time"]).Select(o => o.DeepClone()));
                await Reply(context, 200, new JObject { ["data"] = data });
            });
            app.MapGet("/orders/{id}", async (HttpContext context, string id) =>
            {
                if (!orders.TryGetValue(id, out var order)) { await Reply(context, 404, Error("order not found")); return; }
                lock (orders) order = (JObject)order.DeepClone();
                await Reply(context, 200, new JObject { ["order"] = order });
            });
            app.MapPost("/orders/{id}/{action}", async (HttpContext context, string id, string action) =>
            {
                if (!orders.TryGetValue(id, out var order)) { await Reply(context, 404, Error("order not found")); return; }
                var request = JObject.Parse(await Body(context) is var text && text != "" ? text : "{}");
                var state = (string)order["state"];
                lock (orders)
                {
                    switch (action)
                    {
                        case "accept" when state == "OFFERED":
                            order["state"] = "ACCEPTED";
                            order["ready_for_pickup_time_minutes"] = request["minutes"];
                            order["accepted_by"] = request["accepted_by"];
                            break;
                        case "deny" when state == "OFFERED":
                        case "cancel" when state == "OFFERED" || state == "ACCEPTED":
                            order["state"] = "FAILED";
                            order["status"] = "COMPLETED";
                            order["cancel_reason"] = request["reason"];
                            break;
                        case "ready" when state == "ACCEPTED":
                            order["state"] = "HANDED_OFF";
                            break;
                        case "readytime" when state == "ACCEPTED":
                            order["ready_for_pickup_time_minutes"] = request["minutes"];
                            break;
                        case "fulfillmentissues" when state == "OFFERED" || state == "ACCEPTED":
                            order["fulfillment_issues"] = request["fulfillment_issues"];
                            break;
                        case "adjustprice" when state != "FAILED":
                            var adjustments = order["price_adjustments"] as JArray ?? new JArray();
                            adjustments.Add(request);
                            order["price_adjustments"] = adjustments;
                            break;
                        default:
                            state = null;
                            break;
                    }
                }
                if (state == null) await Reply(context, 409, Error($"the order is {order["state"]}: {action} is not possible"));
                else await Reply(context, 204, null);
            });
            // Any non-empty client id and secret get a token here, and no route checks the tokens
            // it records; Uber's token endpoint checks the credentials, and its order calls
            // require the token.
            app.MapPost("/token", async context =>
            {
                var request = JObject.Parse(await Body(context));
                var clientId = (string)request["client_id"];
                if (string.IsNullOrEmpty(clientId) || string.IsNullOrEmpty((string)request["client_secret"]))
                {
                    await Reply(context, 401, Error("client id and secret are required"));
                    return;
                }
                var token = Convert.ToBase64String(Guid.NewGuid().ToByteArray());
                tokens[token] = clientId;
                await Reply(context, 200, new JObject { ["access_token"] = token, ["expires_in"] = 2592000 });
            });
            return app;
        }

        static HashSet<string> Words(string text) =>
            new HashSet<string>((text ?? "").Split(',', StringSplitOptions.RemoveEmptyEntries | StringSplitOptions.TrimEntries), StringComparer.OrdinalIgnoreCase);

        static JObject Error(string message) => new JObject { ["message"] = message };

        static async Task<string> Body(HttpContext context)
        {
            using var reader = new StreamReader(context.Request.Body);
            return await reader.ReadToEndAsync();
        }

        static async Task Reply(HttpContext context, int status, JObject body)
        {
            context.Response.StatusCode = status;
            if (body == null) return;
            context.Response.ContentType = "application/json";
            await context.Response.WriteAsync(body.ToString(Newtonsoft.Json.Formatting.None));
        }
    }
}
