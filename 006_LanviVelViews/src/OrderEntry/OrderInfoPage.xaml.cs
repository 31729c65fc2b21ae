using System;
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrderInfoPage : ContentPage
    {
        public OrderInfoPage()
        {
            try
            {
                InitializeComponent();
                // Resolves the shared view model from the default container; throws if no
                // OrderEntryViewModel is registered, which the catch below absorbs, leaving the
                // page without a binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                // Reported without rethrowing, so the page still opens even if startup failed.
                Crashes.TrackError(ex);
            }
        }

        void ScrollOrderTypeIntoView(OrderType orderType)
        {
        }
    }
}
