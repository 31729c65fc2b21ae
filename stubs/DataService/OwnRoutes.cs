// Stands in for the data service's own work on the routes that no PosExtensions function answers
// (shared/routes.tsv "none", and the routes 008 added): each reads the same database through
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
            Get(api, "inventory/VerifyRetailInventory", async q => await VerifyInventory(Int(q, "itemId"), Double(q, "quantity")));
            Get(api, "inventory/VerifyRetailItemRecipeInventory", async q => await VerifyInventory(Int(q, "itemId"), Double(q, "quantity")));
            api.MapPost("settle/savetransaction", async context =>
            {
                using var reader = new System.IO.StreamReader(context.Request.Body);
                var dto = JsonConvert.DeserializeObject<SaveTransactionDTO>(await reader.ReadToEndAsync());
                await JsonReply.Write(context, await SaveTransaction(dto));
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
        /// Whether the stock on hand covers quantity of the menu item's recipe, as the order entry's
        /// own check does: the first ingredient that falls short, else the last one's figures.
        /// </summary>
        static async Task<VerifyRetailInventoryResult> VerifyInventory(int itemId, double quantity)
        {
            var result = new VerifyRetailInventoryResult { IsSuccessful = true };
            var recipe = (await InventoryHelpers.GetMenuItemRecipe((int)Enums.eItemTypeId.RegularItem, itemId)).ToList();
            result.RetailCount = recipe.Count;
            using (var db = new AppDBContext())
                result.ItemName = await db.RegularMenuItems.Where(x => x.RegularItemId == itemId).Select(x => x.ItemName).FirstOrDefaultAsync();
            foreach (var ingredient in recipe)
            {
                result.QuantityOnHand = await InventoryHelpers.GetInventoryItemQuantityRemaining(ingredient.InventoryId.GetValueOrDefault());
                result.QuantityRequested = ingredient.Quantity.GetValueOrDefault() * quantity;
                if (result.QuantityRequested > result.QuantityOnHand)
                {
                    result.IsSuccessful = false;
                    result.NotValidMessage = $"{result.ItemName}: {result.QuantityOnHand} on hand, {result.QuantityRequested} requested";
                    break;
                }
            }
            return result;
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
