// Stand-in for Xamarin.CommunityToolkit (not served here): the XAML namespace that its users name.
using Xamarin.Forms;

[assembly: XmlnsDefinition("http://xamarin.com/schemas/2020/toolkit", "Xamarin.CommunityToolkit.Effects")]
