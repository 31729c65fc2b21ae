// Stands in for the data service's own work on the routes that only the desktop view models call
// and that no PosExtensions function answers: gift cards kept in the
// store's own database (GiftCards, GiftCardTransactions, GiftCardServerLog) and delivery dispatch
// (Deliveries, the delivery orders' DeliveryStatus, drivers, the delivery app's devices), and the
// Uber Eats order inbox, which it asks of the Uber Eats order service (stubs/UberEats). Each reads and writes
// the same database through AppDBContext and PosExtensions, from what the client sends and reads.
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Reflection;
using System.Threading.Tasks;
using LormeTia;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Http;
using Microsoft.AspNetCore.Routing;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace DataService
{
    public static class RoutesDesktop
    {
        public static void Map(RouteGroupBuilder api)
        {
            Get(api, "giftcards/getgiftcardinfobycardtrack", async q => await GiftCardInfo(q["cardTrack"], Value<bool>(q, "neverExpires")));
            Post<SaveNewGiftCardDTO>(api, "giftcards/savenewgiftcardandreturnorderid", async dto =>
            {
                using (var db = new AppDBContext())
                {
                    var card = dto.GiftCardInfo;
                    db.GiftCards.Add(new GiftCard
                    {
                        GiftCardStripe = card.GiftCardStripe, UserId = card.UserId, Disable = false, TimeDateStamp = DateTime.Now,
                        Expires = card.Expires, VoidBy = 0, PinNumber = card.PinNumber ?? 0, VoidReason = "",
                        GiftCardTypeID = card.GiftCardTypeID, RowGuid = Guid.NewGuid(), IsSynced = false
                    });
                    await db.SaveChangesAsync();
                }
                return await AddValue(dto.GiftCardInfo.GiftCardStripe, dto.GiftCardInfo.UserId ?? 0, dto.Amount, dto.PosStationId);
            });
            Get(api, "giftcards/giftcardaddvalueandreturnorderid", async q =>
                await AddValue(q["cardTrack"], Value<int>(q, "userId"), Value<double>(q, "amount"), Value<int>(q, "posStationId")));
            Get(api, "giftcards/enabledisablegiftcard", async q =>
            {
                string track = q["cardTrack"];
                using var db = new AppDBContext();
                var card = await db.GiftCards.Where(x => x.GiftCardStripe == track).OrderByDescending(x => x.GiftCardID).FirstOrDefaultAsync();
                if (card == null) return false;
                card.Disable = !Value<bool>(q, "isCurrentlyDisabled");
                card.IsSynced = false;
                return await db.SaveChangesAsync() == 1;
            });
            Get(api, "giftcards/voidgiftcardtransaction", async q =>
            {
                var transactionId = Value<int>(q, "transactionId");
                using var db = new AppDBContext();
                var row = await db.GiftCardTransactions.FirstOrDefaultAsync(x => x.TransactionId == transactionId);
                if (row == null) return false;
                row.Void = true;
                row.IsSynced = false;
                return await db.SaveChangesAsync() == 1;
            });
            Post<GiftCardServerLog>(api, "giftcards/savegiftcardserverlog", async entry =>
            {
                using var db = new AppDBContext();
                entry.TimeDateStamp ??= DateTime.Now;
                entry.Void ??= false;
                entry.Archived ??= false;
                db.GiftCardServerLog.Add(entry);
                return await db.SaveChangesAsync() == 1;
            });
            Post<DataServiceDTOs.GetGiftCardsServerLogDTO>(api, "giftcards/getgiftcardsserverlog", async dto =>
            {
                using var db = new AppDBContext();
                var rows = db.GiftCardServerLog.Where(x => x.Archived != true);
                if (!dto.ShowVoids) rows = rows.Where(x => x.Void != true);
                if (!string.IsNullOrEmpty(dto.TransactionType) && dto.TransactionType != "-") rows = rows.Where(x => x.TranCode == dto.TransactionType);
                return await rows.OrderByDescending(x => x.GiftCardServerLogId).ToListAsync();
            });
            // Deliveries: the orders of the delivery order type (3), out with a driver (Deliveries row,
            // DeliveryStatus 1) and back (TimeIn, DeliveryStatus 2).
            Get(api, "deliveries/unsentdeliverieslist", async q =>
            {
                using var db = new AppDBContext();
                var orders = await db.Tickets.Where(x => x.OrderTypeId == 3 && x.Void != true && x.Archived != true && (x.DeliveryStatus ?? 0) == 0)
                    .OrderBy(x => x.TicketId).ToListAsync();
                return await OpenDeliveries(db, orders, Value<bool>(q, "vatTax"), q["dueText"], false, false);
            });
            Get(api, "deliveries/checkindeliverieslist", async q =>
            {
                var driverId = Value<int>(q, "driverID");
                var closed = Value<bool>(q, "isClosed");
                using var db = new AppDBContext();
                var ids = await db.Deliveries.Where(x => x.UserId == driverId && (closed ? x.TimeIn != null : x.TimeIn == null)).Select(x => x.TicketId).ToListAsync();
                var orders = await db.Tickets.Where(x => ids.Contains(x.TicketId) && x.Void != true && x.Archived != true).OrderBy(x => x.TicketId).ToListAsync();
                return await OpenDeliveries(db, orders, Value<bool>(q, "vatTax"), q["balanceDueText"], Value<bool>(q, "deliveryCheckInSettleButton"), Value<bool>(q, "deliveryCheckInSettleCashButton"));
            });
            Get(api, "deliveries/driverslist", async q =>
            {
                var permissionId = Value<int>(q, "driverPermissionId");
                using var db = new AppDBContext();
                var users = db.Users.AsQueryable();
                if (permissionId > 0)
                {
                    var mapped = db.PermissionMapping.Where(x => x.PermissionId == permissionId).Select(x => x.UserId);
                    users = users.Where(x => mapped.Contains(x.UserId));
                }
                if (Value<bool>(q, "clockedInDriversOnly"))
                {
                    var clockedIn = db.TimeSheet.Where(x => x.ShiftEnd == null).Select(x => x.UserId);
                    users = users.Where(x => clockedIn.Contains(x.UserId));
                }
                var drivers = new List<DriverInfo>();
                foreach (var user in await users.OrderBy(x => x.UserId).ToListAsync())
                {
                    var today = DateTime.Today;
                    var trips = await db.Deliveries.Where(x => x.UserId == user.UserId && x.TimeOut >= today).ToListAsync();
                    var statistics = new DriverStatistics
                    {
                        CurrentCount = trips.Count(x => x.TimeIn == null),
                        BusinessDayCount = trips.Count,
                        CheckInButtonEnabled = trips.Any(x => x.TimeIn == null)
                    };
                    statistics.CurrentCountText = q["OUTText"] + " " + statistics.CurrentCount;
                    user.FullNameFirstLast ??= (user.FirstName + " " + user.LastName).Trim();
                    drivers.Add(new DriverInfo { UserInfo = user, DriverStatistics = statistics });
                }
                return drivers;
            });
            Get(api, "deliveries/savenewdelivery", async q =>
            {
                var orderId = Value<int>(q, "orderId");
                var driverId = Value<int>(q, "userId");
                using var db = new AppDBContext();
                var order = await db.Tickets.FirstOrDefaultAsync(x => x.TicketId == orderId);
                if (order == null) return false;
                db.Deliveries.Add(new Delivery { TicketId = orderId, UserId = driverId, TimeOut = DateTime.Now });
                order.DeliveryStatus = 1;
                if (Value<bool>(q, "deliveryTransferOrderToDriver")) order.UserId = driverId;
                return await db.SaveChangesAsync() > 0;
            });
            Get(api, "deliveries/checkindelivery", async q => await Delivered(Value<int>(q, "orderId"), true));
            // The driver is back and hands in the cash: what is due is paid in cash into the driver's cash
            // drawer (as the other settle paths take the user's), less the cash discount (a percentage).
            Get(api, "deliveries/checkinandsettledeliverycash", async q =>
            {
                var orderId = Value<int>(q, "orderId");
                if (!await Delivered(orderId, true)) return false;
                var order = await PosExtensions._settleScreenClasses.LoadOrderToSettle(orderId, Value<bool>(q, "vatTax"));
                var due = order.BalanceDue ?? 0;
                if (due <= 0) return true;
                var discount = Math.Round(due * Value<double>(q, "cashDiscountRate") / 100, 2);
                var status = await OwnRoutes.SaveTransaction(new SaveTransactionDTO
                {
                    transactionTypeId = (int)Enums.PaymentMethods.Cash, txAmount = due - discount, txAmountTendered = due - discount, CashDiscount = discount, currentOrder = order,
                    currentUserCashDrawerId = await PosExtensions._userAndPermissionsClasses.UserCashDrawerAssignment(Value<int>(q, "userId")), PosStationId = Value<int>(q, "posStationId"),
                    autoSettleFractionalBalance = Value<bool>(q, "autoSettleFractionalBalance"), autoSettleOrdersWithNoTransactions = Value<bool>(q, "autoSettleOrdersWithNoTransactions")
                });
                return status.TransactionId > 0;
            });
            Get(api, "deliveries/undocheckindelivery", async q => await Delivered(Value<int>(q, "orderId"), false));
            Get(api, "deliveries/updatedeliverystatus", async q => await SetDeliveryStatus(Value<int>(q, "orderId"), Value<int>(q, "deliveryStatus")));
            Get(api, "deliveries/canceldelivery", async q =>
            {
                var orderId = Value<int>(q, "orderId");
                using var db = new AppDBContext();
                db.Deliveries.RemoveRange(db.Deliveries.Where(x => x.TicketId == orderId));
                await db.SaveChangesAsync();
                return await SetDeliveryStatus(orderId, 0);
            });
            Get(api, "deliveries/getdeliveryappregistrations", async q =>
            {
                using var db = new AppDBContext();
                var registrations = await db.DeliveryAppRegistrations.OrderBy(x => x.Id).ToListAsync();
                foreach (var registration in registrations)
                    registration.DriverName = await db.Users.Where(x => x.UserId == registration.DriverId).Select(x => x.FirstName + " " + x.LastName).FirstOrDefaultAsync();
                return registrations;
            });
            Post<DeliveryAppRegistration>(api, "deliveries/savedeliveryappregistration", async registration =>
            {
                using var db = new AppDBContext();
                registration.TimeStamp = DateTime.Now;
                db.DeliveryAppRegistrations.Add(registration);
                await db.SaveChangesAsync();
                return registration.Id;
            });
            Post<DeliveryAppTransfer>(api, "deliveries/savedeliveryapptransfer", async transfer =>
            {
                using var db = new AppDBContext();
                db.DeliveryAppTransfers.Add(transfer);
                await db.SaveChangesAsync();
                return transfer.Id;
            });
            // Uber Eats: each route asks the Uber Eats order service (stand-in stubs/UberEats) at the
            // address of the setting WELSANEX_UBEREATS_URL and hands back what it answers ("" when
            // an action succeeded, "error - ..." when it did not).
            Get(api, "ubereats/ubereatsgetorderslist", async q => await UberEats(HttpMethod.Get, $"orders?state={q["state"]}&status={q["status"]}", null));
            Get(api, "ubereats/ubereatsgetorderdetails", async q => await UberEats(HttpMethod.Get, "orders/" + q["orderId"], null));
            Get(api, "ubereats/ubereatsacceptorder", async q => await UberEatsAction(q["uberEatsOrderId"], "accept",
                new JObject { ["minutes"] = Value<int>(q, "minutes"), ["external_id"] = (string)q["externalId"], ["accepted_by"] = (string)q["acceptedBy"] }));
            Get(api, "ubereats/ubereatsdenyorder", async q => await UberEatsAction(q["orderId"], "deny", new JObject { ["reason"] = (string)q["reasonInfo"], ["type"] = (string)q["denyOrderType"] }));
            Get(api, "ubereats/ubereatscancelorder", async q => await UberEatsAction(q["orderId"], "cancel", new JObject { ["reason"] = (string)q["reasonInfo"], ["type"] = (string)q["denyOrderType"] }));
            Get(api, "ubereats/ubereatsmarkorderready", async q => await UberEatsAction(q["orderId"], "ready", new JObject()));
            Get(api, "ubereats/ubereatsupdateorderreadytime", async q => await UberEatsAction(q["orderId"], "readytime", new JObject { ["minutes"] = Value<int>(q, "minutes") }));
            Get(api, "ubereats/ubereatsadjustorderprice", async q => await UberEatsAction(q["orderId"], "adjustprice",
                new JObject { ["amount"] = Value<double>(q, "amount"), ["tax_rate"] = Value<double>(q, "taxRate"), ["reason"] = (string)q["reasonCode"], ["description"] = (string)q["reasonDescription"] }));
            // Items out of stock: the fulfilment issues go to the order's own (its orderId names it).
            Post<JObject>(api, "ubereats/resolvefulfillmentissues", async request =>
                await UberEatsAction((string)request["orderId"], "fulfillmentissues", new JObject { ["fulfillment_issues"] = request["fulfillment_issues"] }));
            Get(api, "ubereats/ubereatsaccesstokenfromclientcredentials", async q =>
            {
                var answer = await UberEats(HttpMethod.Post, "token", new JObject { ["client_id"] = (string)q["clientId"], ["client_secret"] = (string)q["clientSecret"] });
                if (answer.StartsWith("error")) return answer;
                uberEatsToken = (string)JObject.Parse(answer)["access_token"];
                return "";
            });
            Get(api, "ubereats/ubereatsgetordercount", async q =>
            {
                var answer = await UberEats(HttpMethod.Get, "orders?state=OFFERED", null);
                return new PosExtensions.UberEatsOrderCountInfo { PendingOrders = answer.StartsWith("error") ? 0 : ((JArray)JObject.Parse(answer)["data"]).Count };
            });
            Get(api, "ubereats/saveubereatsordertopos", async q =>
            {
                var answer = await UberEats(HttpMethod.Get, "orders/" + q["id"], null);
                if (answer.StartsWith("error")) return 0;
                return await UberEatsOrderToPos((JObject)JObject.Parse(answer)["order"]);
            });
        }

        /// <summary>
        /// The card of that track with its transactions and totals; a track that no card has is a
        /// card not yet activated (Pending), as the gift card screen expects.
        /// </summary>
        static async Task<GiftCard> GiftCardInfo(string track, bool neverExpires)
        {
            using var db = new AppDBContext();
            var card = await db.GiftCards.Where(x => x.GiftCardStripe == track).OrderByDescending(x => x.GiftCardID).FirstOrDefaultAsync();
            if (card == null)
                return new GiftCard { GiftCardStripe = track, GiftCardTypeID = (int)Enums.eGiftCardTypeID.Pending, Disable = false };
            card.GiftCardTransactions = await db.GiftCardTransactions.Where(x => x.GiftCardStripe == track).OrderBy(x => x.TransactionId).ToListAsync();
            var valid = card.GiftCardTransactions.Where(x => x.Void != true).ToList();
            foreach (var transaction in card.GiftCardTransactions)
                transaction.OrderId = transaction.TicketId;
            card.AddValueTotal = valid.Sum(x => x.AddValueAmount ?? 0);
            card.SalesTotal = valid.Sum(x => x.SaleAmount ?? 0);
            // The start amount, the balance and the expiry as PosExtensions' gift card status slip reads them.
            card.StartAmount = await GiftCardStatus<double>("GetGiftCardStartValueLocal", track);
            card.RemainingAmount = await GiftCardStatus<double>("GetGiftCardCurrentValueLocal", track);
            card.AddValueTotalText = string.Format("{0:C}", card.AddValueTotal);
            card.SalesTotalText = string.Format("{0:C}", card.SalesTotal);
            card.StartAmountText = string.Format("{0:C}", card.StartAmount);
            card.RemainingAmountText = string.Format("{0:C}", card.RemainingAmount);
            card.GiftCardStripeText = card.GiftCardStripe;
            card.CardIDText = card.GiftCardID.ToString();
            card.ExpiresText = await GiftCardStatus<string>("GetGiftCardDateExpires", track, neverExpires);
            return card;
        }

        /// <summary>A figure of PosExtensions' gift card status slip (_giftCardStatus's private functions).</summary>
        static Task<T> GiftCardStatus<T>(string function, params object[] arguments) =>
            (Task<T>)typeof(PosExtensions._giftCardStatus).GetMethod(function, BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, arguments);

        /// <summary>
        /// Value added to a card is sold on an order of its own (one gift card line at the amount,
        /// no tax) that the screen then settles; the card's add-value row names that order.
        /// </summary>
        static async Task<int> AddValue(string track, int userId, double amount, int posStationId)
        {
            int orderTypeId;
            using (var db = new AppDBContext())
                orderTypeId = await db.OrderTypes.OrderBy(x => x.OrderTypeId).Select(x => x.OrderTypeId).FirstAsync();
            var order = new Ticket { UserId = userId, TerminalId = posStationId, OrderTypeId = orderTypeId, Guests = 1, Subtotal = amount, Tax1 = 0, CustomerName = "", Notes = "" };
            var line = new TicketDetail { Qty = 1, ItemName = "GIFT CARD " + track, PriceEach = amount, TaxRateId = 0, ItemType = Enums.eItemTypeId.GiftCard, GuestId = 1 };
            var orderId = await PosExtensions.OrderEntry.SaveOrder(new SubmitOrderDTO { Order = order, OrderDetails = new List<TicketDetail> { line }, UserId = userId });
            using (var db = new AppDBContext())
            {
                db.GiftCardTransactions.Add(new GiftCardTransaction
                {
                    GiftCardStripe = track, UserId = userId, TimeDateStamp = DateTime.Now, SaleAmount = 0, AddValueAmount = amount,
                    VoidReason = "", TicketId = orderId, RowGuid = Guid.NewGuid(), IsSynced = false, Void = false
                });
                await db.SaveChangesAsync();
            }
            return orderId;
        }

        /// <summary>
        /// The delivery orders as the dispatch screen lists them: customer, address, lines and what
        /// is still due (PosExtensions' balance due of the order to settle).
        /// </summary>
        static async Task<List<OpenDelivery>> OpenDeliveries(AppDBContext db, List<Ticket> orders, bool vatTax, string dueText, bool settleButton, bool settleCashButton)
        {
            var list = new List<OpenDelivery>();
            foreach (var order in orders)
            {
                var detail = await db.CustomerDetails.FirstOrDefaultAsync(x => x.CustomerDetailsId == order.CustomerDetailsId) ?? new CustomerDetail();
                var customer = await db.Customers.FirstOrDefaultAsync(x => x.CustomerId == detail.CustomerId) ?? new Customer();
                customer.FullNameText = (customer.FirstName + " " + customer.LastName).Trim();
                customer.PhoneNumberText = customer.PhoneNumber;
                customer.PhoneNumberFormatted = customer.PhoneNumber;
                customer.StreetNumberAndAddress = (detail.StreetNumber + " " + detail.Street).Trim();
                var due = (await PosExtensions._settleScreenClasses.LoadOrderToSettle(order.TicketId, vatTax)).BalanceDue ?? 0;
                list.Add(new OpenDelivery
                {
                    OrderId = order.TicketId, CallCenterTicketId = order.CallCenterTicketId ?? 0, Customer = customer, CustomerDetails = detail,
                    OrderItemCount = await db.TicketDetails.CountAsync(x => x.TicketId == order.TicketId),
                    TimeDateStamp = order.TimeDateStamp ?? DateTime.Now, TimeDateStampText = string.Format("{0:t}", order.TimeDateStamp),
                    BalanceDue = due, BalanceDueText = dueText + " " + string.Format("{0:C}", due),
                    SettleButtonVisible = settleButton && due > 0, SettleCashButtonVisible = settleCashButton && due > 0
                });
            }
            return list;
        }

        /// <summary>The driver is back with the order (or that is undone).</summary>
        static async Task<bool> Delivered(int orderId, bool back)
        {
            using (var db = new AppDBContext())
            {
                var trip = await db.Deliveries.Where(x => x.TicketId == orderId).OrderByDescending(x => x.DeliveryId).FirstOrDefaultAsync();
                if (trip == null) return false;
                trip.TimeIn = back ? DateTime.Now : (DateTime?)null;
                await db.SaveChangesAsync();
            }
            return await SetDeliveryStatus(orderId, back ? 2 : 1);
        }

        static async Task<bool> SetDeliveryStatus(int orderId, int status)
        {
            using var db = new AppDBContext();
            var order = await db.Tickets.FirstOrDefaultAsync(x => x.TicketId == orderId);
            if (order == null) return false;
            order.DeliveryStatus = status;
            await db.SaveChangesAsync();
            return true;
        }

        static readonly HttpClient uberEatsClient = new HttpClient();
        static string uberEatsToken;

        /// <summary>What the Uber Eats order service answers, or "error - ..." when it can't be asked or refuses.</summary>
        static async Task<string> UberEats(HttpMethod method, string path, JObject body)
        {
            var address = Environment.GetEnvironmentVariable("WELSANEX_UBEREATS_URL");
            if (string.IsNullOrEmpty(address)) return "error - no Uber Eats service address (setting WELSANEX_UBEREATS_URL)";
            try
            {
                using var request = new HttpRequestMessage(method, address.TrimEnd('/') + "/" + path);
                if (uberEatsToken != null) request.Headers.Authorization = new System.Net.Http.Headers.AuthenticationHeaderValue("Bearer", uberEatsToken);
                if (body != null) request.Content = new StringContent(body.ToString(), System.Text.Encoding.UTF8, "application/json");
                using var response = await uberEatsClient.SendAsync(request);
                var text = await response.Content.ReadAsStringAsync();
                return response.IsSuccessStatusCode ? text : "error - " + (int)response.StatusCode + " " + text;
            }
            catch (HttpRequestException ex)
            {
                return "error - " + ex.Message;
            }
        }

        static async Task<string> UberEatsAction(string orderId, string action, JObject body)
        {
            var answer = await UberEats(HttpMethod.Post, "orders/" + orderId + "/" + action, body);
            return answer.StartsWith("error") ? answer : "";
        }

        /// <summary>
        /// An accepted Uber Eats order as a POS order: the Uber Eats user's order of the order type
        /// that the settings give its fulfilment (else the first order type), its cart lines at
        /// their price (a line that names a menu item is that item with its tax rate, else a misc
        /// item), its taxes as the order entry's totals work them out, the customer's name and the
        /// Uber Eats order number.
        /// </summary>
        static async Task<int> UberEatsOrderToPos(JObject order)
        {
            var typeSetting = (string)order["fulfillment_type"] switch
            {
                "DELIVERY_BY_UBER" => "UberEatsOrderTypeDeliveryByUber",
                "DELIVERY_BY_MERCHANT" => "UberEatsOrderTypeDeliveryByMerchant",
                "DINE_IN" => "UberEatsOrderTypeDineIn",
                _ => "UberEatsOrderTypePickup"
            };
            var orderTypeId = (int)await PosExtensions.Utilities.MiscUtilities.GetNumeric(typeSetting, 0);
            if (orderTypeId == 0)
                using (var db = new AppDBContext())
                    orderTypeId = await db.OrderTypes.OrderBy(x => x.OrderTypeId).Select(x => x.OrderTypeId).FirstAsync();
            var userId = (int)await PosExtensions.Utilities.MiscUtilities.GetNumeric("UberEatsPosUserId", 0);
            if (userId == 0) userId = 1;
            var lines = new List<TicketDetail>();
            List<RegularMenu> menu;
            List<Tax> taxes;
            using (var db = new AppDBContext())
            {
                menu = await db.RegularMenuItems.ToListAsync();
                taxes = await db.Taxes.ToListAsync();
            }
            foreach (var item in order["carts"]?.SelectMany(c => c["items"] ?? new JArray()) ?? Enumerable.Empty<JToken>())
            {
                var quantity = Math.Max(1, (int?)item["quantity"]?["amount"] ?? 1);
                var total = ((double?)item["gross_amount"]?["amount_e5"] ?? 0) / 100000;
                var named = menu.FirstOrDefault(x => x.ItemName == (string)item["title"]);
                lines.Add(new TicketDetail
                {
                    Qty = quantity, ItemName = (string)item["title"], PriceEach = Math.Round(total / quantity, 2), GuestId = 1, TaxRateId = (short)(named?.TaxRateId ?? 0),
                    ItemType = named == null ? Enums.eItemTypeId.MiscItem : Enums.eItemTypeId.RegularItem, ItemId = named?.RegularItemId ?? 0
                });
            }
            // Each part of each rate on its lines from the rate's minimum on, added on top (VAT: taken out of the prices).
            var vat = await PosExtensions.Utilities.MiscUtilities.GetBool("VatTax", false);
            var tax = new double[4];
            foreach (var rate in lines.GroupBy(x => x.TaxRateId))
            {
                var rateTax = taxes.FirstOrDefault(x => x.TaxRateId == rate.Key);
                var taxable = rate.Sum(x => x.Qty * x.PriceEach) ?? 0;
                if (rateTax == null || taxable <= 0) continue;
                var parts = new[] { (rateTax.Tax1Value, rateTax.Tax1Minimum), (rateTax.Tax2Value, rateTax.Tax2Minimum), (rateTax.Tax3Value, rateTax.Tax3Minimum) };
                for (var part = 1; part <= 3; part++)
                {
                    var (value, minimum) = (parts[part - 1].Item1 ?? 0, parts[part - 1].Item2 ?? 0);
                    if (vat && part > 1 ? taxable > minimum : taxable >= minimum)
                        tax[part] += vat ? taxable / (value + 1) * value : value * taxable;
                }
            }
            var ticket = new Ticket
            {
                UserId = userId, TerminalId = 0, OrderTypeId = orderTypeId, Guests = 1, Subtotal = lines.Sum(x => x.Qty * x.PriceEach), Tax1 = tax[1], Tax2 = tax[2], Tax3 = tax[3],
                CustomerName = (string)order["customers"]?[0]?["name"]?["display_name"] ?? "", Notes = "UBER EATS " + (string)order["display_id"]
            };
            return await PosExtensions.OrderEntry.SaveOrder(new SubmitOrderDTO { Order = ticket, OrderDetails = lines, UserId = userId });
        }

        static void Get(RouteGroupBuilder api, string route, Func<IQueryCollection, Task<object>> work) =>
            api.MapGet(route, async context => await JsonReply.Write(context, await work(context.Request.Query)));

        static void Post<T>(RouteGroupBuilder api, string route, Func<T, Task<object>> work) =>
            api.MapPost(route, async context =>
            {
                using var reader = new StreamReader(context.Request.Body);
                await JsonReply.Write(context, await work(JsonConvert.DeserializeObject<T>(await reader.ReadToEndAsync())));
            });

        static T Value<T>(IQueryCollection query, string name) => (T)FunctionRoute.FromText(query[name], typeof(T));
    }
}
