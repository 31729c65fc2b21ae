/*
 * Carries an order id and a customer account name that starts as an empty string.
 */
namespace LormeTia;

public class PrintCustomerAccountSignatureSlipMessage
{
#region Public Properties

    public string CustomerAccountName { get; set; } = "";
    public int OrderId { get; set; }

#endregion Public Properties
}
