// Stands in for the data service's own work on the settle routes that no PosExtensions function
// answers: the authorisation code of a manually entered card payment (tablet settle), the void
// of a payment (settle screen), each writing the Transactions row that the client names, and the
// settle screen's gift card and loyalty card payments, each a row of the card's own ledger.
using System;
using System.Data.Entity;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using LormeTia;
using Microsoft.AspNetCore.Http;
using Microsoft.AspNetCore.Routing;
using Microsoft.AspNetCore.Builder;
using Newtonsoft.Json;

namespace DataService
{
    public static class RoutesSettle
    {
        public static void Map(RouteGroupBuilder api)
        {
            api.MapGet("settle/transactionsaveextauthcode", async context =>
            {
                var authCode = (int)FunctionRoute.FromText(context.Request.Query["authCode"], typeof(int));
                var transactionId = (int)FunctionRoute.FromText(context.Request.Query["transactionId"], typeof(int));
                await JsonReply.Write(context, await Update(transactionId, x => x.ExtAuthCode = authCode));
            });
            api.MapPost("settle/voidtransaction", async context =>
            {
                using var reader = new StreamReader(context.Request.Body);
                var transaction = JsonConvert.DeserializeObject<Transaction>(await reader.ReadToEndAsync());
                await JsonReply.Write(context, await Update(transaction.TransactionId, x => { x.Void = true; x.IsSynced = false; }));
            });
            // A gift card pays on an order: a sale of that amount from the card; its id comes back.
            api.MapGet("giftcards/savegiftcardtransaction", async context =>
            {
                var q = context.Request.Query;
                var sale = new GiftCardTransaction
                {
                    GiftCardStripe = q["giftCardStripe"], TicketId = Value<int>(q, "orderId"), UserId = Value<int>(q, "cashierId"), SaleAmount = Value<double>(q, "saleAmount"),
                    AddValueAmount = 0, TimeDateStamp = DateTime.Now, VoidReason = "", RowGuid = Guid.NewGuid(), IsSynced = false, Void = false
                };
                using (var db = new AppDBContext())
                {
                    db.GiftCardTransactions.Add(sale);
                    await db.SaveChangesAsync();
                }
                await JsonReply.Write(context, sale.TransactionId);
            });
            // A loyalty card pays on an order: the amount redeemed from the card of that track.
            api.MapGet("loyaltycards/saveloyaltycardtransaction", async context =>
            {
                var q = context.Request.Query;
                string track = q["cardTrack"];
                using var db = new AppDBContext();
                var card = await db.GiftCards.Where(x => x.GiftCardStripe == track).OrderByDescending(x => x.GiftCardID).FirstOrDefaultAsync();
                if (card == null) { await JsonReply.Write(context, false); return; }
                db.LoyaltyCardTransactions.Add(new LoyaltyCardTransaction
                {
                    LoyaltyCardId = card.GiftCardID, TicketId = Value<int>(q, "orderId"), UserId = Value<int>(q, "cashierId"), Amount = Value<double>(q, "saleAmount"),
                    TerminalId = Value<int>(q, "posStationId"), TimeDateStamp = DateTime.Now, Void = false, Archived = false
                });
                await JsonReply.Write(context, await db.SaveChangesAsync() == 1);
            });
        }

        static T Value<T>(IQueryCollection query, string name) => (T)FunctionRoute.FromText(query[name], typeof(T));

        /// <summary>Changes the payment of that id as told and saves it; false when there is none.</summary>
        static async Task<bool> Update(int transactionId, System.Action<Transaction> change)
        {
            using var db = new AppDBContext();
            var row = await db.Transactions.FirstOrDefaultAsync(x => x.TransactionId == transactionId);
            if (row == null) return false;
            change(row);
            return await db.SaveChangesAsync() == 1;
        }
    }
}
