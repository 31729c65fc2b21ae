namespace LormeTia;

/// <summary>
/// The outcome of a card transaction as the payment terminal reports it.
/// </summary>
public class TmsTransactionResult
{
    /// <summary>
    /// The terminal's result codes; a card amount counts as taken for SUCCESS or APPROVED.
    /// </summary>
    public enum ResultCode : int
    {
        SUCCESS,
        APPROVED,
    }
}
