// Stand-in for Xamarin.CommunityToolkit.UI.Views.Options.SnackBarOptions (not served here).
using System;
using Xamarin.Forms;

namespace Xamarin.CommunityToolkit.UI.Views.Options
{
    /// <summary>
    /// Unlike the toolkit's SnackBarOptions, this has no Actions list, so a snack bar here carries
    /// no buttons.
    /// </summary>
    public class SnackBarOptions
    {
        public MessageOptions MessageOptions { get; set; } = new MessageOptions();
        public Thickness CornerRadius { get; set; }
        public TimeSpan Duration { get; set; } = TimeSpan.FromSeconds(3);
        public Color BackgroundColor { get; set; } = Color.Default;
        public bool IsRtl { get; set; }
    }
}
