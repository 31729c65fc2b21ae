/*
 * Parses this page's XAML at runtime to build its content, then stores the named discountsView
 * element in a field.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    public partial class DiscountsPage_Phone : ContentPage
    {
        [global::System.CodeDom.Compiler.GeneratedCode("Xamarin.Forms.Build.Tasks.XamlG", "2.0.0.0")]
        private global::Xamarin.Forms.ContentPage discountsView;

        private void __InitComponentRuntime()
                {Xamarin.Forms.Xaml.Extensions.LoadFromXaml (this, typeof(global::LanviVel.Views.OrderEntry.DiscountsPage_Phone));
            // The lookup must follow LoadFromXaml, because it searches the element tree that call
            // just built.
            this.discountsView = this.FindByName<global::Xamarin.Forms.ContentPage>("discountsView");
        }
    }
}
