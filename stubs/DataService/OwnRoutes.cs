// Stands in for the data service's own work on the routes that no PosExtensions function answers
// (and the routes HttpClientAPI added): each reads the same database through
// AppDBContext or PosExtensions' helpers, from what the client sends and reads.
using System;
using System.Data.Entity;
using System.Linq;
using System.Threading.Tasks;
using LormeTia;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Http;
using Microsoft.AspNetCore.Routing;
using Newtonsoft.Json;
using PosExtensions;
using PosExtensions.InventoryModule;

namespace DataService
{
    public static class OwnRoutes
    {
        public static void Map(RouteGroupBuilder api)
        {
            Get(api, "utilities/heartbeat", q => Task.FromResult<object>(true));
            Get(api, "utilities/databasekeepalive", async q =>
            {
                using var db = new AppDBContext();
                return await db.Database.SqlQuery<int>("SELECT 1").SingleAsync() == 1;
            });
            // The release feed that the app's program info page asks (its UpdateServer setting points here):
            // the release beside this service is the one its PosExtensions was built as.
            Get(api, "androidposversion", q =>
            {
                var pos = typeof(_employeeMessages).Assembly;
                var version = pos.GetName().Version.ToString();
                return Task.FromResult<object>(new { Version = version, PosVersion = version, TimeStamp = System.IO.File.GetLastWriteTimeUtc(pos.Location) });
            });
            Get(api, "utilities/datetimeecho", q => Task.FromResult<object>(DateTime.Now.ToString()));
            Get(api, "utilities/nosalereasons", async q =>
            {
                using var db = new AppDBContext();
                return await db.NoSaleReasons.OrderBy(x => x.NoSaleReason1).ToListAsync();
            });
            Get(api, "settle/foreigncurrencylist", async q =>
            {
                using var db = new AppDBContext();
                return await db.ForeignCurrencies.OrderBy(x => x.CurrencyName).ToListAsync();
            });
            Get(api, "seatingcharts/seatingcharts", async q =>
            {
                using var db = new AppDBContext();
                return await db.SeatingCharts.OrderBy(x => x.SeatingChartsId).ToListAsync();
            });
            Get(api, "timeclock/UserIsClockedIn", async q =>
            {
                var userId = Int(q, "userId");
                using var db = new AppDBContext();
                return await db.TimeSheet.AnyAsync(x => x.UserId == userId && x.ShiftEnd == null);
            });
            Get(api, "deliveries/DriverHasDeliveries", async q =>
            {
                var userId = Int(q, "userId");
                using var db = new AppDBContext();
                return await db.Deliveries.AnyAsync(x => x.UserId == userId && x.TimeIn == null);
            });
            Get(api, "giftcards/GetGiftCard", async q =>
            {
                string trackData = q["trackData"];
                using var db = new AppDBContext();
                return await db.GiftCards.FirstOrDefaultAsync(x => x.GiftCardStripe == trackData);
            });
            Get(api, "employeemessages/UnreadMessagesCount", async q => (await _employeeMessages.EmployeeMessagesList(Int(q, "userId"), true)).Count());
            Get(api, "inventory/VerifyRetailInventory", async q => await VerifyRetailInventory(Int(q, "itemId"), Double(q, "quantity")));
            Get(api, "inventory/VerifyRetailItemRecipeInventory", async q => await VerifyRetailItemRecipeInventory(Int(q, "itemId"), Double(q, "quantity")));
            api.MapPost("settle/savetransaction", async context =>
            {
                using var reader = new System.IO.StreamReader(context.Request.Body);
                var dto = JsonConvert.DeserializeObject<SaveTransactionDTO>(await reader.ReadToEndAsync());
                await JsonReply.Write(context, await SaveTransaction(dto));
            });
            // SQL with its values as parameters (the client's SqlExecute(sql, parameters)): the body's
            // sql, and its parameters object, each property the value of the @ name of its name.
            api.MapPost("utilities/sqlexecute", async context =>
            {
                using var reader = new System.IO.StreamReader(context.Request.Body);
                var body = Newtonsoft.Json.Linq.JObject.Parse(await reader.ReadToEndAsync());
                var sql = (string)body["sql"];
                int rows;
                try
                {
                    using var connection = new System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(false));
                    connection.Open();
                    using var command = new System.Data.SqlClient.SqlCommand(sql, connection);
                    foreach (var parameter in (body["parameters"] as Newtonsoft.Json.Linq.JObject)?.Properties() ?? Enumerable.Empty<Newtonsoft.Json.Linq.JProperty>())
                        command.Parameters.AddWithValue("@" + parameter.Name, (parameter.Value as Newtonsoft.Json.Linq.JValue)?.Value ?? DBNull.Value);
                    rows = await command.ExecuteNonQueryAsync();
                }
                catch (Exception ex)
                {
                    SettingsHelpers.ErrorLog.WriteErrorLogSql(ex, sql);
                    rows = -1;
                }
                await JsonReply.Write(context, rows);
            });
            RoutesSettle.Map(api);
            RoutesOrderEntry.Map(api);
            RoutesDesktop.Map(api);
        }

        static void Get(RouteGroupBuilder api, string route, Func<IQueryCollection, Task<object>> work) =>
            api.MapGet(route, async context => await JsonReply.Write(context, await work(context.Request.Query)));

        static int Int(IQueryCollection query, string name) => (int)FunctionRoute.FromText(query[name], typeof(int));
        static double Double(IQueryCollection query, string name) => (double)FunctionRoute.FromText(query[name], typeof(double));

        /// <summary>
        /// The retail item check as the order entry's own (RetailInventoryVerification): an item with
        /// no recipe passes; else each ingredient's stock on hand, less what is already on order,
        /// must cover the quantity asked; the first that falls short fails with the item's
        /// figures, else the last ingredient's figures come back.
        /// </summary>
        static async Task<VerifyRetailInventoryResult> VerifyRetailInventory(int itemId, double quantity)
        {
            var result = new VerifyRetailInventoryResult { IsSuccessful = true };
            string itemName;
            using (var db = new AppDBContext())
                itemName = await db.RegularMenuItems.Where(x => x.RegularItemId == itemId).Select(x => x.ItemName).FirstOrDefaultAsync();
            foreach (var ingredient in await InventoryHelpers.GetMenuItemRecipe((int)Enums.eItemTypeId.RegularItem, itemId))
            {
                result.ItemName = itemName;
                result.QuantityOnHand = await InventoryHelpers.GetInventoryItemQuantityRemaining(ingredient.InventoryId.GetValueOrDefault());
                result.QuantityAlreadyOnOrder = await QuantityOnOrder(ingredient.InventoryId.GetValueOrDefault());
                result.QuantityRequested = ingredient.Quantity.GetValueOrDefault() * quantity;
                if (result.QuantityRequested > result.QuantityOnHand - result.QuantityAlreadyOnOrder)
                {
                    result.IsSuccessful = false;
                    result.NotValidMessage = $"{itemName}: {result.QuantityOnHand} on hand, {result.QuantityAlreadyOnOrder} on order, {result.QuantityRequested} requested";
                    break;
                }
            }
            return result;
        }

        /// <summary>
        /// The recipe check that order entry makes of every item when inventory is tracked: the
        /// same measure, ingredient by ingredient; its message names the ingredient that falls short.
        /// </summary>
        static async Task<VerifyRetailInventoryResult> VerifyRetailItemRecipeInventory(int itemId, double quantity)
        {
            var result = new VerifyRetailInventoryResult { IsSuccessful = true };
            using var db = new AppDBContext();
            result.ItemName = await db.RegularMenuItems.Where(x => x.RegularItemId == itemId).Select(x => x.ItemName).FirstOrDefaultAsync();
            foreach (var ingredient in await InventoryHelpers.GetMenuItemRecipe((int)Enums.eItemTypeId.RegularItem, itemId))
            {
                var inventoryId = ingredient.InventoryId.GetValueOrDefault();
                var onHand = await InventoryHelpers.GetInventoryItemQuantityRemaining(inventoryId);
                var onOrder = await QuantityOnOrder(inventoryId);
                var requested = ingredient.Quantity.GetValueOrDefault() * quantity;
                if (requested > onHand - onOrder)
                {
                    var name = await db.InventoryItems.Where(x => x.InventoryId == inventoryId).Select(x => x.ItemName).FirstOrDefaultAsync();
                    result.IsSuccessful = false;
                    result.NotValidMessage = $"{result.ItemName}: {name} {onHand} on hand, {onOrder} on order, {requested} requested";
                    break;
                }
            }
            return result;
        }

        /// <summary>
        /// What the open orders' lines will still take of an inventory item: the recipe quantity of
        /// each line not yet taken from stock (InventoryUpdateUsage's selection).
        /// </summary>
        static async Task<double> QuantityOnOrder(int inventoryId)
        {
            using var db = new AppDBContext();
            return await db.Database.SqlQuery<double?>(
                "Select Sum((TicketDetails.Quantity - IsNull(TicketDetails.InventoryAddedQty, 0)) * InventoryItemAssignments.Quantity) From TicketDetails " +
                "Inner Join InventoryItemAssignments On TicketDetails.ItemTypeId = InventoryItemAssignments.ItemTypeId And TicketDetails.ItemId = InventoryItemAssignments.ItemId " +
                "Inner Join Tickets On Tickets.TicketId = TicketDetails.TicketId Where InventoryItemAssignments.InventoryId = @p0 " +
                "And Tickets.Archived = 0 And Tickets.DrawerReset = 0 And Tickets.Void = 0 And IsNull(TicketDetails.InventoryAddedQty, 0) < TicketDetails.Quantity",
                new System.Data.SqlClient.SqlParameter("@p0", inventoryId)).SingleAsync() ?? 0;
        }

        /// <summary>
        /// Records a payment on the order, then sets the order's status by PosExtensions' own rules
        /// (MiscUtilities.SetOrderStatus: settled when its transactions cover its total).
        /// </summary>
        internal static async Task<TransactionStatus> SaveTransaction(SaveTransactionDTO dto)
        {
            var order = dto.currentOrder;
            var transaction = new Transaction
            {
                TransactionTypeId = dto.transactionTypeId,
                TicketId = order.TicketId,
                UserId = order.UserId,
                TerminalId = dto.PosStationId,
                CashDrawerId = dto.currentUserCashDrawerId,
                Amount = dto.txAmount,
                AmountTendered = dto.txAmountTendered,
                GratuityAmount = dto.gratuityAmount,
                BankCheckNumber = dto.checkNumber,
                ExtAuthCode = dto.extAuthCode,
                CashDiscount = dto.CashDiscount ?? 0,
                CreditCardFees = dto.CreditCardFees ?? 0,
                TimeDateStamp = DateTime.Now,
                Void = false,
                Archived = false,
                DrawerReset = false,
                DrawerResetId = 0,
                RowGuid = Guid.NewGuid()
            };
            using (var db = new AppDBContext())
            {
                db.Transactions.Add(transaction);
                await db.SaveChangesAsync();
            }
            // PosExtensions' own status rules read the order's id and total under these names.
            order.OrderId ??= order.TicketId;
            order.Total ??= order.OrderTotal ?? (await _settleScreenClasses.LoadOrderToSettle(order.TicketId, false)).OrderTotal;
            var settled = await PosExtensions.Utilities.MiscUtilities.SetOrderStatus(order, dto.autoSettleFractionalBalance, dto.autoSettleOrdersWithNoTransactions);
            return new TransactionStatus { TransactionId = transaction.TransactionId, IsSettled = settled };
        }
    }
}
