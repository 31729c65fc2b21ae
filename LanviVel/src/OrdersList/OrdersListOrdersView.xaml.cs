using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia;
using LormeTia;

namespace LanviVel.Views.OrdersList
{
    /// <summary>
    /// Show a list of orders
    /// Inherits from ContentView
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListOrdersView : ContentView
    {
        /// <summary>
        /// Initialize a new instance of the OrdersListOrdersView class
        /// </summary>
        public OrdersListOrdersView()
        {
            // A XAML load failure is reported to App Center and swallowed, so the app keeps
            // running with an empty or partly built view instead of crashing.
            try
            {
                InitializeComponent();
            }
            catch (Exception exc)
            {
                Crashes.TrackError(exc);
            }
        }
    }
}
