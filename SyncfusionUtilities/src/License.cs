/*
 * Supplies a fixed license key string through one static method.
 */
namespace SyncfusionUtilities
{
    public class License
    {
        /// <summary>
        /// Static, so callers need no instance; returns the same literal every call.
        /// </summary>
        public static string LicenseKey()
        {
            return "YOUR_SYNCFUSION_LICENSE_KEY";
        }

    }
}
