// Stand-in for Microsoft.AppCenter (a crash and analytics service that can't be had here):
// what would be sent is written to the program's error log folder instead.
using System;
using System.Collections.Generic;
using System.IO;

namespace Microsoft.AppCenter
{
    public static class AppCenter
    {
        internal static string UserId { get; private set; } = "";

        public static void SetUserId(string userId) => UserId = userId ?? "";

        /// <summary>Appends one entry to appcenter.log beside the error log (same folder as SettingsHelpers.ErrorLog).</summary>
        internal static void Write(string kind, string text)
        {
            try
            {
                var folder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\Welsanex Point Of Sale\\ErrorLog";
                Directory.CreateDirectory(folder);
                var entry = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {kind} user={UserId}{Environment.NewLine}{text}{Environment.NewLine}";
                File.AppendAllText(Path.Combine(folder, "appcenter.log"), entry);
                if (Environment.GetEnvironmentVariable("APPCENTER_STDERR") == "1") Console.Error.Write(entry);
            }
            catch (Exception)
            {
                // Tracking never throws into the caller, as the real service doesn't.
            }
        }
    }
}

namespace Microsoft.AppCenter.Crashes
{
    public static class Crashes
    {
        public static void TrackError(Exception exception, IDictionary<string, string> properties = null, params object[] attachments)
        {
            var props = properties == null ? "" : string.Join(", ", properties) + Environment.NewLine;
            Microsoft.AppCenter.AppCenter.Write("error", props + exception);
        }
    }
}

namespace Microsoft.AppCenter.Analytics
{
    public static class Analytics
    {
        public static void TrackEvent(string name, IDictionary<string, string> properties = null)
        {
            var props = properties == null ? "" : " " + string.Join(", ", properties);
            Microsoft.AppCenter.AppCenter.Write("event", name + props);
        }
    }
}
