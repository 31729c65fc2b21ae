using CommunityToolkit.Mvvm.DependencyInjection;
using System;
using Xamarin.Forms;
using NormeVia.ViewModels.OrderEntry;
using LormeTia;
using Syncfusion.SfNumericUpDown.XForms;
using Microsoft.AppCenter.Crashes;

namespace LanviVel.Views.OrderEntry
{
    [Xamarin.Forms.Xaml.XamlCompilation(Xamarin.Forms.Xaml.XamlCompilationOptions.Compile)]
    public partial class OrderInfoPage_Phone : ContentPage
    {
        public OrderInfoPage_Phone()
        {
            try
            {
                InitializeComponent();
                // The page shares the view model registered in the Ioc container, so it shows the
                // same order as the rest of order entry; GetRequiredService throws if none is
                // registered.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                // The failure is only reported, so the page still opens, possibly without its
                // layout or binding.
                Crashes.TrackError(ex);
            }
        }

        void ScrollOrderTypeIntoView(OrderType orderType)
        {

        }
    }
}
