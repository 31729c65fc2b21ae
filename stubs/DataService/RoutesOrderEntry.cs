// Stands in for the data service's own work on the order entry routes that no PosExtensions
// function answers: a loyalty card typed on the order entry screen's loyalty page that the store
// doesn't know yet is issued (a GiftCards row of the loyalty type), and its id goes back.
using System;
using System.Data.Entity;
using System.Threading.Tasks;
using LormeTia;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Routing;

namespace DataService
{
    public static class RoutesOrderEntry
    {
        public static void Map(RouteGroupBuilder api)
        {
            // The customer the client names has no column on the card; the card is the store's.
            api.MapGet("giftcards/SaveNewLoyaltyCard", async context =>
            {
                var query = context.Request.Query;
                var card = new GiftCard
                {
                    GiftCardStripe = query["giftCardStripe"], UserId = (int)FunctionRoute.FromText(query["userId"], typeof(int)),
                    Disable = false, TimeDateStamp = DateTime.Now, VoidBy = 0, PinNumber = 0, VoidReason = "",
                    GiftCardTypeID = (int)Enums.eGiftCardTypeID.LoyaltyCardOnly, RowGuid = Guid.NewGuid(), IsSynced = false
                };
                using (var db = new AppDBContext())
                {
                    db.GiftCards.Add(card);
                    await db.SaveChangesAsync();
                }
                await JsonReply.Write(context, card.GiftCardID);
            });
        }
    }
}
