// Stand-in for Xamarin.CommunityToolkit.Helpers.XCT (not served here): the toolkit's start-up call.
namespace Xamarin.CommunityToolkit.Helpers
{
    public static class XCT
    {
        /// <summary>Readies the toolkit; the stand-in needs nothing readied.</summary>
        public static void Init()
        {
        }
    }
}
