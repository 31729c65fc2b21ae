/*
 * Loyalty card figures that CustomerReceiptInfo carries in its LoyaltyCardInfo property.
 */
namespace LormeTia;

public class LoyaltyCardReceiptInfo
{
    public double Accrued { get; set; }

    public double Redeemed { get; set; }

    public int LoyaltyCardId { get; set; }

    public string TrackData { get; set; }
}
