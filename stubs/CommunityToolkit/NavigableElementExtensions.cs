// Stand-in for Xamarin.CommunityToolkit.Extensions.NavigableElementExtensions (not served here): a
// snack bar is a line of text that the device shows for a while; here it goes to standard output.
using System;
using System.Threading.Tasks;
using Xamarin.CommunityToolkit.UI.Views.Options;
using Xamarin.Forms;

namespace Xamarin.CommunityToolkit.Extensions
{
    public static class NavigableElementExtensions
    {
        /// <summary>Raised with each snack bar's message as it is shown (a host may show it its own way).</summary>
        public static event EventHandler<string> SnackBarShown;

        public static Task<bool> DisplaySnackBarAsync(this NavigableElement element, SnackBarOptions snackBarOptions)
        {
            var message = snackBarOptions?.MessageOptions?.Message ?? "";
            if (SnackBarShown != null) SnackBarShown(element, message);
            else Console.WriteLine("[snackbar] " + message);
            return Task.FromResult(false);
        }
    }
}
