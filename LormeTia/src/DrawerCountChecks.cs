/*
 * Plain data for one counted check: amount, item identifier and reference number.
 */
namespace LormeTia
{
    public class DrawerCountChecks
    {
        public double Amount { get; set; }
        public string ItemGuid { get; set; }
        public string ReferenceNumber { get; set; }
    }
}
