// Stand-in for Xamarin.Essentials.Browser: there is no browser on the host, so the address that
// would be opened is printed for the person at the screen.
using System;
using System.Threading.Tasks;

namespace Xamarin.Essentials
{
    public enum BrowserLaunchMode
    {
        SystemPreferred,
        External,
    }

    public static class Browser
    {
        public static Task<bool> OpenAsync(string uri, BrowserLaunchMode launchMode)
        {
            Console.WriteLine($"[open uri] {uri}");
            return Task.FromResult(true);
        }
    }
}
