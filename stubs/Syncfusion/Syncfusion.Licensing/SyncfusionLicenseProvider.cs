// Stand-in for Syncfusion.Licensing (the licence check of Syncfusion's controls, not served here).
// No key is valid to the stand-in, as the placeholder key is invalid to the real library: the first
// registration says so once on standard error, and the controls go on working as the real ones do
// with a licence notice.
using System;

namespace Syncfusion.Licensing
{
    public static class SyncfusionLicenseProvider
    {
        private static bool _noticeShown;

        /// <summary>Takes the application's licence key; the stand-in accepts none.</summary>
        public static void RegisterLicense(string licenseKey)
        {
            if (_noticeShown) return;
            _noticeShown = true;
            Console.Error.WriteLine("Syncfusion: the registered licence key is not valid (stand-in controls; licence notice only).");
        }
    }
}
