/*
 * Plain data for one counted gift certificate, shaped like a counted check.
 */
namespace LormeTia
{
    public class DrawerCountGiftCertificates
    {
        public double Amount { get; set; }
        public string ItemGuid { get; set; }
        public string ReferenceNumber { get; set; }
    }
}
