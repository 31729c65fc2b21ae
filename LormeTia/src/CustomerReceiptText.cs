/*
 * Holds the label and notice strings a customer receipt uses, such as refund, order-source,
 * payment-state, house-account, signature and split wording. CustomerReceiptInfo carries one
 * instance in its CustomerReceiptText property. Each member is an auto-property without an
 * initializer, so any unassigned label is null.
 */
namespace LormeTia;

public class CustomerReceiptText
{
    public string RefundText { get; set; }

    public string CallCenterOrder { get; set; }

    public string ExistingOrderUpdate { get; set; }

    public string Update { get; set; }

    public string DelayOrder { get; set; }

    public string WebOrder { get; set; }

    public string OrderNotes { get; set; }

    public string BarTab { get; set; }

    public string Paid { get; set; }

    public string PayAtDelivery { get; set; }

    public string PayAtPickup { get; set; }

    public string CustomerAccountTransaction { get; set; }

    public string Account { get; set; }

    public string Amount { get; set; }

    public string Gratuity { get; set; }

    public string Total { get; set; }

    public string IAgreeToChargeTheAboveTotal { get; set; }

    public string AmountToMyHouseAccount { get; set; }

    public string Signature { get; set; }

    public string Split { get; set; }
}
