/*
 * A plain result row of a customer lookup, keyed by the integer CustomerId.
 */
namespace LormeTia
{
    // Customs, non-mapped objects
    public class CallCenterCustomerSearchResult
    {
        public string? Name { get; set; }
        public string? Address { get; set; }
        public int CustomerId { get; set; }
        public string? Phone { get; set; }
    }
}
