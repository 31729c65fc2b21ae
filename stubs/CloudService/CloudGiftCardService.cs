// Stands in for the cloud service's sign-in and gift card ledger as the app's cloud client
// (CloudClient ClientLibrary) and the gift card screen use them: POST /Token signs the store's account in
// (password grant), and with its bearer token api/giftcardactivate, api/giftcardverify,
// api/giftcarddeactivate and api/gifttransaction activate a card with its first value, read it,
// deactivate it, and add value to it or take a sale from it. Cards are held in memory. The store's
// setting CloudServiceURL points the app here (under a path such as /cloudservice2, which the
// client's url check asks for). Settings: CloudService:Port (WELSANEX_CLOUDSERVICE_PORT, default
// 7768), CloudService:UserName and CloudService:Password (the account; any account when unset).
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

namespace CloudService
{
    /// <summary>
    /// Build wires two routes over shared in-memory state: /Token checks the form's password grant
    /// against the configured account and stores each new token with its user, and /api/{work}
    /// admits only a Bearer token from that map, then finds the card by TrackData, ignoring case.
    /// Activation numbers cards from an interlocked counter and records a positive initial amount
    /// as an add-value transaction. Each read sums a card's balance from its transactions, under
    /// its lock. Refused activate, verify and deactivate calls still answer 200 with IsSuccessful
    /// false; only gifttransaction answers 409, and it refuses a sale above the balance.
    /// </summary>
    public static class CloudGiftCardService
    {
        public static WebApplication Build(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            if (Environment.GetEnvironmentVariable("WELSANEX_CLOUDSERVICE_PORT") is string port && port != "")
                builder.Configuration.AddInMemoryCollection(new Dictionary<string, string> { ["CloudService:Port"] = port });
            builder.Configuration.AddCommandLine(args);
            builder.WebHost.UseUrls("http://127.0.0.1:" + builder.Configuration.GetValue("CloudService:Port", 7768));
            var userName = builder.Configuration["CloudService:UserName"];
            var password = builder.Configuration["CloudService:Password"];
            var app = builder.Build();
            var tokens = new ConcurrentDictionary<string, string>();
            var cards = new ConcurrentDictionary<string, Card>(StringComparer.OrdinalIgnoreCase);
            var nextId = 0;

            app.MapPost("/Token", async context =>
            {
                var form = await context.Request.ReadFormAsync();
                string user = form["username"];
                if (form["grant_type"] != "password" || string.IsNullOrEmpty(user) ||
                    (!string.IsNullOrEmpty(userName) && (user != userName || (!string.IsNullOrEmpty(password) && form["password"] != password))))
                {
                    await Reply(context, 400, new JObject { ["error"] = "invalid_grant", ["error_description"] = "The user name or password is incorrect." });
                    return;
                }
                var token = Convert.ToBase64String(Guid.NewGuid().ToByteArray());
                tokens[token] = user;
                await Reply(context, 200, new JObject { ["access_token"] = token, ["token_type"] = "bearer", ["expires_in"] = 86400, ["userName"] = user });
            });
            app.MapPost("/api/{work}", async (HttpContext context, string work) =>
            {
                var header = (string)context.Request.Headers.Authorization ?? "";
                if (!header.StartsWith("Bearer ") || !tokens.ContainsKey(header.Substring(7).Trim()))
                {
                    await Reply(context, 401, new JObject { ["message"] = "Authorization has been denied for this request." });
                    return;
                }
                var request = JObject.Parse(await Body(context));
                var asked = work == "gifttransaction" ? (JObject)request["Card"] ?? new JObject() : request;
                var track = (string)asked["TrackData"] ?? "";
                cards.TryGetValue(track, out var card);
                JObject answer;
                switch (work)
                {
                    case "giftcardactivate":
                        if (card != null) { answer = Refused(card.ToJson(), "The card is already activated.", alreadyActivated: true); break; }
                        card = new Card
                        {
                            CardId = System.Threading.Interlocked.Increment(ref nextId), TrackData = track, MerchantId = (string)asked["MerchantId"],
                            StoreId = (string)asked["StoreId"], Expires = (DateTime?)asked["Expires"] ?? DateTime.Now.AddYears(1)
                        };
                        var first = (double?)asked["InitialAmount"] ?? 0;
                        if (first > 0) card.Add(1, first, (int?)asked["LastPosOrderId"] ?? 0, (string)asked["CashierName"]);
                        cards[track] = card;
                        answer = Approved(card.ToJson());
                        break;
                    case "giftcardverify":
                        answer = card == null ? Refused(new JObject { ["TrackData"] = track }, "Card not found.") : Approved(card.ToJson());
                        break;
                    case "giftcarddeactivate":
                        if (card == null) { answer = Refused(new JObject { ["TrackData"] = track }, "Card not found."); break; }
                        card.Deactivated = true;
                        answer = Approved(card.ToJson());
                        break;
                    case "gifttransaction":
                        var amount = (double?)request["Amount"] ?? 0;
                        var type = (int?)request["TransactionType"] ?? 0;
                        JObject cardJson;
                        if (card == null) cardJson = Refused(new JObject { ["TrackData"] = track }, "Card not found.");
                        else if (card.Deactivated) cardJson = Refused(card.ToJson(), "The card is deactivated.");
                        else if (type == 0 && amount > card.Balance) cardJson = Refused(card.ToJson(), "Insufficient funds.", insufficientFunds: true);
                        else
                        {
                            card.Add(type, amount, (int?)request["OrderId"] ?? 0, (string)request["CashierName"]);
                            cardJson = Approved(card.ToJson());
                        }
                        request["Card"] = cardJson;
                        request["IsSuccessful"] = cardJson["IsSuccessful"];
                        request["ErrorMessage"] = cardJson["ErrorMessage"];
                        // A refused transaction is a refused request (the client takes any 200 as done).
                        if (!(bool)cardJson["IsSuccessful"]) { await Reply(context, 409, request); return; }
                        answer = request;
                        break;
                    default:
                        await Reply(context, 404, new JObject { ["message"] = "No such work: " + work });
                        return;
                }
                await Reply(context, 200, answer);
            });
            return app;
        }

        static JObject Approved(JObject card)
        {
            card["IsSuccessful"] = true;
            return card;
        }

        static JObject Refused(JObject card, string message, bool alreadyActivated = false, bool insufficientFunds = false)
        {
            card["IsSuccessful"] = false;
            card["ErrorMessage"] = message;
            card["AlreadyActivated"] = alreadyActivated;
            card["InsufficientFunds"] = insufficientFunds;
            return card;
        }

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

        /// <summary>One gift card of the ledger: its value comes from its add-value (1) and sale (0) transactions.</summary>
        class Card
        {
            public int CardId;
            public string TrackData, MerchantId, StoreId;
            public DateTime Expires;
            public bool Deactivated;
            readonly List<JObject> transactions = new List<JObject>();

            public double AddValueTotal => Sum(1);
            public double SalesTotal => Sum(0);
            public double Balance => AddValueTotal - SalesTotal;
            double Sum(int type) { lock (transactions) return transactions.Where(t => (int)t["TransactionType"] == type).Sum(t => (double)t["Amount"]); }

            public void Add(int type, double amount, int orderId, string cashier)
            {
                lock (transactions)
                    transactions.Add(new JObject
                    {
                        ["TransactionId"] = transactions.Count + 1, ["CardId"] = CardId, ["TrackData"] = TrackData, ["TransactionType"] = type,
                        ["Amount"] = amount, ["OrderId"] = orderId, ["CashierName"] = cashier, ["DateTimeStamp"] = DateTime.Now, ["Void"] = false
                    });
            }

            public JObject ToJson()
            {
                lock (transactions)
                    return new JObject
                    {
                        ["CardID"] = CardId, ["TrackData"] = TrackData, ["MerchantId"] = MerchantId, ["StoreId"] = StoreId, ["Expires"] = Expires,
                        ["Deactivated"] = Deactivated, ["GiftCardAddValueTotal"] = AddValueTotal, ["GiftCardSalesTotal"] = SalesTotal,
                        ["GiftCardAvailableBalance"] = Balance, ["GiftCardTransactions"] = new JArray(transactions.Select(t => (JObject)t.DeepClone()))
                    };
            }
        }
    }
}
