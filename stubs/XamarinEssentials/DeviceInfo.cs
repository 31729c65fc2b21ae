// Stand-in for Xamarin.Essentials.DeviceInfo: the device is this machine, shown by stubs/AndroidHost
// as an Android tablet (a phone with WELSANEX_IDIOM=Phone).
using System;

namespace Xamarin.Essentials
{
    public static class DeviceInfo
    {
        public static string Idiom => Environment.GetEnvironmentVariable("WELSANEX_IDIOM") == "Phone" ? "Phone" : "Tablet";
        public static string Model => "AndroidHost";
        public static string Name => Environment.MachineName;
        public static string Manufacturer => "Welsanex stand-in";
        public static string Platform => "Android";
        public static string VersionString => Environment.OSVersion.VersionString;
    }
}
