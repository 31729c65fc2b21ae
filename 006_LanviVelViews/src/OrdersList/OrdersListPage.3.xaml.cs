using Microsoft.Extensions.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

using LormeTia;
using NormeVia.ViewModels;
using NormeVia;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListPage : ContentPage
    {
        /// <summary>
        /// Builds the page from its XAML; controls named there stay null until InitializeComponent
        /// has run.
        /// </summary>
        public OrdersListPage()
        {
            
            // Must run before any code touches controls declared in the XAML.
            InitializeComponent();
        }
    }
}
