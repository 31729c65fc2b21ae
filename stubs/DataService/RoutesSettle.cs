// Stands in for the data service's own work on the settle routes that no PosExtensions function
// answers: the authorisation code of a manually entered card payment (tablet settle) and the void
// of a payment (settle screen). Each writes the Transactions row that the client names.
using System.Data.Entity;
using System.IO;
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
        }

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
