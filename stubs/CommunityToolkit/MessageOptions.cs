// Stand-in for Xamarin.CommunityToolkit.UI.Views.Options.MessageOptions (not served here).
using Xamarin.Forms;

namespace Xamarin.CommunityToolkit.UI.Views.Options
{
    /// <summary>
    /// Holds a snack bar message's text settings.
    /// </summary>
    public class MessageOptions
    {
        public string Message { get; set; }
        public Color Foreground { get; set; } = Color.Default;
        public Font Font { get; set; }
        public Thickness Padding { get; set; }
    }
}
