/*
 * Xamarin.Forms content view whose layout comes from XAML compiled at build time.
 */
using LanviVel.ViewModels;

using NormeVia;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PrintOrderView : ContentView
    {
        public PrintOrderView ()
		{
			// Builds the XAML-defined content; the view has none before this call.
			InitializeComponent ();
        }
	}
}
