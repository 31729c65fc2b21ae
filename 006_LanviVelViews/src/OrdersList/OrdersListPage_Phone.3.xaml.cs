using System.Collections.Concurrent;
using System.Timers;
using LormeTia;
using LanviVel.Themes;
using NormeVia;
using NormeVia.Factories;
using CommunityToolkit.Mvvm.Input;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Timer = System.Timers.Timer;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListPage_Phone : ContentPage
    {
        #region Public Constructors
        /// <summary>
        /// Phone layout of the open-orders list; markup is compiled at build time, so XAML errors
        /// surface when building rather than at page load.
        /// </summary>
        public OrdersListPage_Phone()
        {
            // Must run first, since named elements declared in the XAML stay null until it loads
            // the markup.
            InitializeComponent();
        }
        #endregion
    }
}
