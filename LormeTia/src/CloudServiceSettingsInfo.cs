/*
 * Plain settings holder for cloud services: gift and loyalty card switches, online ordering
 * switches, store and merchant identifiers, and a url with a user name and password.
 */
namespace LormeTia;

public class CloudServiceSettingsInfo
{
	public int CardsExpire { get; set; }

	public bool GiftCardsEnabled { get; set; }

	public bool LoyaltyCardsEnabled { get; set; }

	public string MerchantId { get; set; }

	public int NewOrderUserId { get; set; }

	public bool OnlineOrderingEnabled { get; set; }

	public bool OnlineOrderingReceiveOrders { get; set; }

	public string Password { get; set; }

	public string StoreId { get; set; }

	public string url { get; set; }

	public string UserName { get; set; }
}
