/*
 * Content view that loads its compiled XAML layout, reporting any load exception to App Center
 * rather than failing construction.
 */
using System;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListOrdersView_Phone : ContentView
    {
        public OrdersListOrdersView_Phone ()
        {
            try
            {
                this.InitializeComponent ();
            }
            catch (Exception e)
            {
                // Construction still succeeds after this, so the view may show partial or no
                // content.
                Crashes.TrackError(e);
            }
        }
    }
}
